' OLE DB implementation of Tecnologia that creates OleDb connections, commands, data adapters and
' parameters.
Imports ValmeZo
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Text

<MarkAttribute(DataProviderType.OleDb)>
Public Class TecnologiaOLEDB
    Inherits Tecnologia

    Public Overrides Function NewCommand() As DbCommand

        Return New OleDbCommand()

    End Function

    Public Overrides Function NewConnection() As DbConnection

        ' If building the connection fails, the exception goes to ExcepcionSilenciosa and Nothing
        ' is returned instead of the error propagating.
        Try

            Return New OleDbConnection()

        Catch ex As Exception

            ExcepcionSilenciosa(ex)

            Return Nothing

        End Try

    End Function

    Public Overrides Function NewConnection(log As StringBuilder) As DbConnection

        Dim connection = CType(NewConnection(), OleDbConnection)

        If log IsNot Nothing Then

            ' Each provider info message is appended to the log as its own line for as long as the
            ' connection lives. A Nothing log adds no handler.
            AddHandler connection.InfoMessage, Sub(sender, args) log.AppendLine(args.Message)

        End If

        Return connection

    End Function

    Public Overrides Function NewDataAdapter() As DbDataAdapter

        Return New OleDbDataAdapter()

    End Function

    Public Overrides Function NewDbParameter() As DbParameter

        Return New OleDbParameter()

    End Function

End Class
