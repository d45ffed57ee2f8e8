' Builds a command on the given connection with cleaned SQL text and no time limit.
Imports System.Data.Common
Imports System.Runtime.CompilerServices
Public Module ExtensionesDeDbConnection
    <Extension>
    Public Function CreateDbCommand(dbConnection As DbConnection, sql As String) As DbCommand
        Dim dbCommand As DbCommand = dbConnection.CreateCommand()
        dbCommand.Connection = dbConnection
        ' Leading semicolons are stripped; a timeout of 0 waits without limit.
        dbCommand.CommandText = sql.TrimStart(";"c)
        dbCommand.CommandTimeout = 0
        Return dbCommand
    End Function
End Module
