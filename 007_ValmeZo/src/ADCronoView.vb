' Publishes directory user and group listings as SQL views. Each concrete class carries its SQL
' name through an attribute. When Table runs, it resolves an ICronoViewActiveDirectory
' implementation, asks it for one listing, and turns the answer into a DataTable by writing it to
' CSV and parsing that text back. Filter values such as a group or user name are plain properties
' tagged Sql.Index(0) and are read at call time. ADCronoView adds nothing of its own and gives the
' four views a common base.
Imports Sydadex.Sql

Public MustInherit Class ADCronoView
Inherits DataTableCronoView
Implements MiscCronoView

End Class

<Sql.Name("crono$active_directory_users")>
Public Class ActiveDirectoryUsersCronoView
Inherits ADCronoView

Public Const ViewName As String = "crono.active_directory_users"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

<Sql.Index(0)>
Public Property GroupName As String

''' <summary>
''' Returns Nothing instead of a column schema, so this view's columns come only from the CSV that
''' Table parses.
''' </summary>
Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
        Return Nothing
    End Get
End Property

Public Overrides Function Table() As DataTable
    Dim cvad = CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory)()
    Dim group As String = Me.GroupName
    ' Because of the CSV round trip, column names and types follow the listing's CSV output, not
    ' any constant in this file.
    Return cvad.ActiveDirectoryUsers(group).ToCsv.CsvToDataTable
End Function

End Class

<Sql.Name("crono$Active_Directory_Groups")>
Public Class ActiveDirectoryGroupsCronoView
Inherits ADCronoView

Public Const ViewName As String = "crono.active_directory_groups"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

''' <summary>
''' These are column names for code that reads the parsed table; Table neither creates nor checks
''' them.
''' </summary>
Public Const GrouptypeColumnName As String = "grouptype"
Public Const NameColumnName As String = "name"
Public Const DistinguishednameColumnName As String = "distinguishedname"

<Sql.Index(0)>
Public Property GroupName As String

Public Overrides Function Table() As DataTable
    Dim group As String = Me.GroupName
    Dim cvad = CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory)()
    Return cvad.ActiveDirectoryGroups(group).ToCsv.CsvToDataTable()
End Function

End Class


<Sql.Name("crono$Active_Directory_My_Groups")>
Public Class ActiveDirectoryMyGroupsCronoView
Inherits ADCronoView

Public Const ViewName As String = "crono.active_directory_my_groups"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

Public Const GrouptypeColumnName As String = "grouptype"
Public Const NameColumnName As String = "name"
Public Const DistinguishednameColumnName As String = "distinguishedname"

Public Overrides Function Table() As DataTable
    Dim cvad = CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory)()
    ' This view has no filter property, so the provider is called without arguments.
    Return cvad.ActiveDirectoryMyGroups().ToCsv.CsvToDataTable()
End Function

End Class

<Sql.Name("crono$Active_Directory_Groups_Of")>
Public Class ActiveDirectoryGroupsOfsCronoView
Inherits ADCronoView

Public Const ViewName As String = "crono.active_directory_groups_of"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

Public Const GrouptypeColumnName As String = "grouptype"
Public Const NameColumnName As String = "name"
Public Const DistinguishednameColumnName As String = "distinguishedname"

<Sql.Index(0)>
Public Property UserName As String

Public Overrides Function Table() As DataTable
    Dim user As String = Me.UserName
    Dim cvad = CurrentDomain.CreateConcreteType(Of ICronoViewActiveDirectory)()
    Dim result = cvad.ActiveDirectoryUserGroups(user).ToCsv.CsvToDataTable
    Return result
End Function

End Class
