''' <summary>
''' Binding properties for a catalogs-server site: the site type is fixed as CatalogsServerSite,
''' while the user group is settable.
''' </summary>
Public Class CatalogsAndReportsBindingProperties
    Implements IBindingProperties

    Public ReadOnly Property Type As SiteTypes Implements IBindingProperties.Type
        Get
            Return SiteTypes.CatalogsServerSite
        End Get
    End Property

    Public Property Users As IUserGroup Implements IBindingProperties.Users
End Class
