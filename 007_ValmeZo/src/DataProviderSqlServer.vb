' Supplies Microsoft.Data.SqlClient connections, commands, data adapters and parameters for a SQL
' Server data source through the DataProvider factory methods.
Imports Microsoft.Data.SqlClient
Imports System.Data.Common
Imports System.Text

<MarkAttribute(DataProviderType.SqlServer)>
Public Class DataProviderSqlServer
    Inherits DataProvider

    Public Sub New(ds As Sydadex.Sql.IDataSource)
        MyBase.New(ds)
    End Sub

    Public Overrides Function NewConnection() As DbConnection
        Try
            ' With FireInfoMessageEventOnUserErrors off, SqlClient raises server errors as
            ' exceptions instead of passing them to InfoMessage.
            Return New SqlConnection With {.FireInfoMessageEventOnUserErrors = False}
        Catch ex As Exception
            ex.ExcepcionSilenciosa()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' When a log is given, every informational message the server sends on this connection, such
    ''' as PRINT output, is appended to it as its own line.
    ''' </summary>
    Public Overrides Function NewConnection(log As StringBuilder) As DbConnection
        Dim conn = DirectCast(NewConnection(), SqlConnection)
        If log IsNot Nothing Then
            AddHandler conn.InfoMessage, Sub(sender As Object, args As SqlInfoMessageEventArgs) log.AppendLine(args.Message)
        End If
        Return conn
    End Function

    Public Overrides Function NewCommand() As DbCommand
        Return New SqlCommand()
    End Function

    Public Overrides Function NewDataAdapter() As DbDataAdapter
        Return New SqlDataAdapter()
    End Function

    Public Overrides Function NewDbParameter() As DbParameter
        Return New SqlParameter()
    End Function
End Class
