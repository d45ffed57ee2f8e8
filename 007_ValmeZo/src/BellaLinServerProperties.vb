' Binding properties for a BellaLinServer site: they hold a user group and always report the site
' type as BellaLinServer.
Imports System.Text.Json.Serialization

Public Class BellaLinServerProperties
  Implements IBindingProperties

  Property Users As IUserGroup Implements IBindingProperties.Users

  Public ReadOnly Property Type As SiteTypes Implements IBindingProperties.Type
    Get
      Return SiteTypes.BellaLinServer
    End Get
  End Property

End Class
