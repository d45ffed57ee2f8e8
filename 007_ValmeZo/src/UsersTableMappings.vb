''' <summary>
''' Names a users table and its id, name, email, active and admin columns, and ColumnsDefinitions
''' pairs each name with its type text in that order. The id column is the nvarchar(100) primary
''' key. Only the active column is declared NOT NULL, with a default of NO, while the admin column
''' is a plain boolean. The second constructor takes every name from a UsersTableInfo; after the
''' parameterless constructor the properties stay Nothing until they are set.
''' </summary>
Public Class UsersTableMappings
	Implements ISpecialTableMappings

	Public Property SchemaName As String Implements ISpecialTableMappings.SchemaName
	Public Property TableName As String Implements ISpecialTableMappings.TableName
	Public Property UserIdColumn As String
	Public Property UserNameColumn As String
	Public Property UserEmailColumn As String
	Public Property ActiveColumn As String
	Public Property IsAdminColumn As String

	Public Function ColumnsDefinitions() As IEnumerable(Of (String, String)) Implements ISpecialTableMappings.ColumnsDefinitions
		Return New (String, String)() {
			(UserIdColumn, "nvarchar(100) PRIMARY KEY"),
			(UserNameColumn, "nvarchar(100)"),
			(UserEmailColumn, "nvarchar(100)"),
			(ActiveColumn, "boolean NOT NULL DEFAULT NO"),
			(IsAdminColumn, "boolean")
		}
	End Function

	Public Sub New()
	End Sub

	Public Sub New(info As UsersTableInfo)
		SchemaName = info.SchemaName
		TableName = info.TableName
		UserIdColumn = info.UserIdColumn
		UserNameColumn = info.UserNameColumn
		UserEmailColumn = info.UserEmailColumn
		ActiveColumn = info.ActiveColumn
		IsAdminColumn = info.IsAdminColumn
	End Sub
End Class
