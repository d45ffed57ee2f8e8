''' <summary>
''' Names a user groups table with a group id column, declared nvarchar(100) PRIMARY KEY, and a
''' parent id column of the same width with no constraint. The names come from a
''' UserGroupsTableInfo, or from setting the properties before ColumnsDefinitions is read.
''' </summary>
Public Class UserGroupsTableMappings
	Implements ISpecialTableMappings

	Public Property SchemaName As String Implements ISpecialTableMappings.SchemaName
	Public Property TableName As String Implements ISpecialTableMappings.TableName
	Public Property GroupIdColumn As String
	Public Property ParentIdColumn As String

	Public Function ColumnsDefinitions() As IEnumerable(Of (String, String)) Implements ISpecialTableMappings.ColumnsDefinitions
		Return New (String, String)() {
			(GroupIdColumn, "nvarchar(100) PRIMARY KEY"),
			(ParentIdColumn, "nvarchar(100)")
		}
	End Function

	Public Sub New()
	End Sub

	Public Sub New(info As UserGroupsTableInfo)
		SchemaName = info.SchemaName
		TableName = info.TableName
		GroupIdColumn = info.GroupIdColumn
		ParentIdColumn = info.ParentIdColumn
	End Sub
End Class
