' SQL Server implementation of Tecnologia that creates SqlClient connections, commands, data
' adapters and parameters.
Imports ValmeZo
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Text

<MarkAttribute(DataProviderType.SqlServer)>
Public Class TecnologiaSqlServer
    Inherits Tecnologia

    Public Overrides Function NewConnection() As DbConnection

        Try

            ' With FireInfoMessageEventOnUserErrors False, user errors raise SqlException rather
            ' than InfoMessage events, so the log only receives informational messages.
            Return New SqlConnection() With {.FireInfoMessageEventOnUserErrors = False}

        Catch ex As Exception

            ExcepcionSilenciosa(ex)

            Return Nothing

        End Try

    End Function

    Public Overrides Function NewConnection(log As StringBuilder) As DbConnection

        Dim connection = CType(NewConnection(), SqlConnection)

        If log IsNot Nothing Then

            ' Each InfoMessage text is appended as a line. Passing Nothing for log skips attaching
            ' the handler.
            AddHandler connection.InfoMessage, Sub(sender, args) log.AppendLine(args.Message)

        End If

        Return connection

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
