''' <summary>
''' Groups the mappings of the log, user, user group and membership tables in one object.
''' </summary>
Public Class SpecialTablesMappings
	Public Property LogsTable As LogsTableMappings
	Public Property UsersTable As UsersTableMappings
	Public Property UserGroupsTable As UserGroupsTableMappings
	Public Property MembershipsTable As MembershipsTableMappings
End Class
