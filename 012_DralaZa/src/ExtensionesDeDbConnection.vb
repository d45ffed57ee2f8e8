' Chooses the provider-specific command and parameter classes from the runtime type of the
' connection. Only SqlConnection and OdbcConnection are handled; any other DbConnection raises
' NotImplementedException.
Imports Sydadex.Sql
Imports ValmeZo
Imports System.Data.Common
Imports Microsoft.Data.SqlClient
Imports System.Data.Odbc
Imports System.Runtime.CompilerServices

Friend Module ExtensionesDeDbConnection

    ''' <summary>
    ''' Unlike CreateDbParameter, this carries no Extension attribute, so callers invoke it as a
    ''' plain module function.
    ''' </summary>
    Function CreateDbCommand(conn As DbConnection, sql As String) As DbCommand
        If TypeOf conn Is SqlConnection Then
            Return New SqlCommand(sql, conn)
        ElseIf TypeOf conn Is OdbcConnection Then
            Return New OdbcCommand(sql, conn)
        Else
            Throw New NotImplementedException
        End If
    End Function

    <Extension>
    Function CreateDbParameter(conn As DbConnection, kvp As KeyValuePair(Of String, Object)) As DbParameter

        ' Keys get an "@" prefix for both providers, e.g. key "id" becomes parameter "@id".
        If TypeOf conn Is SqlConnection Then
            Return New SqlParameter With {
                .ParameterName = $"@{kvp.Key}",
                .Value = kvp.Value
            }
        ElseIf TypeOf conn Is OdbcConnection Then
            Return New OdbcParameter With {
                .ParameterName = $"@{kvp.Key}",
                .Value = kvp.Value
            }
        Else
            Throw New NotImplementedException
        End If

    End Function

End Module
