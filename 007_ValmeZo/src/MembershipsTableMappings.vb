''' <summary>
''' Names a memberships table and its group id and user id columns, and ColumnsDefinitions declares
''' both columns as nvarchar(100) tagged PRIMARY KEY. The names come from a MembershipsTableInfo, or
''' from setting the properties after the parameterless constructor.
''' </summary>
Public Class MembershipsTableMappings
	Implements ISpecialTableMappings

	Public Property SchemaName As String Implements ISpecialTableMappings.SchemaName
	Public Property TableName As String Implements ISpecialTableMappings.TableName
	Public Property GroupIdColumn As String
	Public Property UserIdColumn As String

	Public Function ColumnsDefinitions() As IEnumerable(Of (String, String)) Implements ISpecialTableMappings.ColumnsDefinitions
		Return New (String, String)() {
			(GroupIdColumn, "nvarchar(100) PRIMARY KEY"),
			(UserIdColumn, "nvarchar(100) PRIMARY KEY")
		}
	End Function

	Public Sub New()
	End Sub

	Public Sub New(info As MembershipsTableInfo)
		SchemaName = info.SchemaName
		TableName = info.TableName
		GroupIdColumn = info.GroupIdColumn
		UserIdColumn = info.UserIdColumn
	End Sub
End Class
