Public Class SydadexWebBindingProperties
    Implements IBindingProperties

    ''' <summary>
    ''' Always an SydadexWeb site, whatever the assigned users.
    ''' </summary>
    Public ReadOnly Property Type As SiteTypes Implements IBindingProperties.Type
        Get
            Return SiteTypes.SydadexWeb
        End Get
    End Property

    Public Property Users As IUserGroup Implements IBindingProperties.Users
End Class
