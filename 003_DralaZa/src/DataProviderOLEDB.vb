' Supplies System.Data.OleDb objects to the data-provider layer and can optionally capture the
' provider's info messages.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Text

<MarkAttribute(DataProviderType.OLEDB)>
Public Class DataProviderOLEDB : Inherits DataProvider

    Public Sub New(ds As IDataSource)
        MyBase.New(ds)
    End Sub

    Public Overrides Function NewCommand() As DbCommand
        Return New OleDbCommand()
    End Function

    ''' <summary>
    ''' Failures are handed to ExcepcionSilenciosa, and the method returns Nothing rather than
    ''' throwing.
    ''' </summary>
    Public Overrides Function NewConnection() As DbConnection
        Try
            Return New OleDbConnection()
        Catch ex As Exception
            ex.ExcepcionSilenciosa
        End Try
        Return Nothing
    End Function

    Public Overrides Function NewConnection(log As StringBuilder) As DbConnection
        Dim result As OleDbConnection = CType(NewConnection(), OleDbConnection)
        ' With a log, each InfoMessage from the provider is appended as one line for as long as
        ' the connection lives.
        If log IsNot Nothing Then AddHandler result.InfoMessage, Sub(sender As Object, args As OleDbInfoMessageEventArgs) log.AppendLine(args.Message)
        Return result
    End Function


    Public Overrides Function NewDataAdapter() As DbDataAdapter
        Return New OleDbDataAdapter()
    End Function

    Public Overrides Function NewDbParameter() As DbParameter
        Return New OleDbParameter()
    End Function
    
End Class
