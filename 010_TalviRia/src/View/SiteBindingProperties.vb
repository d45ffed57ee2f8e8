Imports ValmeZo

Namespace View

    ''' <summary>
    ''' The properties of a local site binding (SiteTypes.LocalSite): its users.
    ''' </summary>
    Public Class SiteBindingProperties
        Implements IBindingProperties

        Public ReadOnly Property Type As SiteTypes Implements IBindingProperties.Type
            Get
                Return SiteTypes.LocalSite
            End Get
        End Property

        Public Property Users As IUserGroup Implements IBindingProperties.Users

    End Class

    ''' <summary>
    ''' The properties of a web site binding (SiteTypes.WebSite): its users.
    ''' </summary>
    Public Class SydadexWebSiteProperties
        Implements IBindingProperties

        Public ReadOnly Property Type As SiteTypes Implements IBindingProperties.Type
            Get
                Return SiteTypes.WebSite
            End Get
        End Property

        Public Property Users As IUserGroup Implements IBindingProperties.Users

    End Class

    ''' <summary>
    ''' The properties of a JSON API binding (SiteTypes.JsonApi): its users.
    ''' </summary>
    Public Class JsonApiSiteProperties
        Implements IBindingProperties

        Public ReadOnly Property Type As SiteTypes Implements IBindingProperties.Type
            Get
                Return SiteTypes.JsonApi
            End Get
        End Property

        Public Property Users As IUserGroup Implements IBindingProperties.Users

    End Class

End Namespace
