Imports Amazon.IdentityManagement
Imports Amazon.IdentityManagement.Model
Imports ValmeZo
Imports Sydadex.Sql.CompilerServices
Imports Sydadex.Sql
Imports System.Security.Cryptography

''' <summary>
''' CronoView que obtiene todas los usuarios de IAM.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "aws.users".</remarks>
<Name("Aws$users")>
Public Class IAMUsersCronoView
    Inherits AwsCronoView(Of Amazon.IdentityManagement.Model.User)
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "aws.users"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Envía las consultas necesarias y añade las filas a la CronoView.
    ''' </summary>
    Public Overrides Sub FillRows(context As TranspileContext)
        ' Each user returned becomes one row, with no extra columns added.
        Dim users = Client.IdentityManagement.ListUsers
        AddRows(users)
    End Sub

End Class

''' <summary>
''' CronoView que obtiene todas los roles de IAM.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "aws.roles".</remarks>
<Name("Aws$roles")>
Public Class IAMRolesCronoView
    Inherits AwsCronoView(Of Role)
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "aws.roles"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Envía las consultas necesarias y añade las filas a la CronoView.
    ''' </summary>
    Public Overrides Sub FillRows(context As TranspileContext)
        ' Each role returned becomes one row, with no extra columns added.
        Dim roles = Client.IdentityManagement.ListRoles
        AddRows(roles)
    End Sub

End Class

''' <summary>
''' CronoView que obtiene todas los Access Keys de IAM.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "aws.access_keys".</remarks>
<Name("Aws$access_keys")>
Public Class IAMAccessKeysCronoView
    Inherits AwsCronoView(Of AccessKeyMetadata)
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "aws.access_keys"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Envía las consultas necesarias y añade las filas a la CronoView.
    ''' </summary>
    Public Overrides Sub FillRows(context As TranspileContext)
        ' Each access key entry returned becomes one row, with no extra columns added.
        Dim access_keys = Client.IdentityManagement.ListAccessKeys
        AddRows(access_keys)
    End Sub

End Class

''' <summary>
''' CronoView que obtiene todas los Attached Role Policies de IAM.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "aws.attached_role_policies".</remarks>
<Name("Aws$attached_role_policies")>
Public Class AttachedRolePoliciesCronoView
    Inherits AwsCronoView(Of AttachedPolicyType)
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "aws.attached_role_policies"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Envía las consultas necesarias y añade las filas a la CronoView.
    ''' </summary>
    Public Overrides Sub FillRows(context As TranspileContext)
        ' One request gets the role list, then one more request runs per role for its attached
        ' policies. Cost grows with the number of roles.
        Dim iam = Client.IdentityManagement
        Dim roles = iam.ListRoles
        For Each role In roles
            ' Built once per role and shared by all of that role's policy rows. This column is
            ' what ties a policy row back to its role. A role with no attached policies
            ' produces no rows.
            Dim RoleNameKV = KeyValue("RoleName", role.RoleName)
            For Each att_pol In iam.AttachedRolePolicies(role)
                AddRow(att_pol, RoleNameKV)
            Next
        Next
    End Sub

End Class
