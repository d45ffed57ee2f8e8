' Site binding contracts: a host with its authentication mode and anonymous-access flag, and a
' site's type with its user group.
Imports System.Net.Security
Imports System.Security.Claims
Imports Sydadex.Sql

<SDL("BINDING INFO")>
Public Interface IBindingInfo

    ReadOnly Property Host As String
    ReadOnly Property AuthenticationMode As SydadexAuthenticationMode
    ReadOnly Property AllowAnonymousAccess As Boolean

End Interface

Public Interface IBindingProperties

    ReadOnly Property Type As SiteTypes
    Property Users As IUserGroup

End Interface
