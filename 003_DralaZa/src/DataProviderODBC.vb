' Supplies System.Data.Odbc objects to the data-provider layer and can optionally capture the
' driver's info messages into a log.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Text

<MarkAttribute(DataProviderType.ODBC)>
Public Class DataProviderODBC : Inherits DataProvider

    ''' <summary>
    ''' A driver name in the braced form used by the Driver keyword of ODBC connection strings,
    ''' covering Excel workbook formats.
    ''' </summary>
    Public Const DefaultExcelDriver As String = "{Microsoft Excel Driver (*.xls, *.xlsx, *.xlsm, *.xlsb)}"

    Public Sub New(ds As IDataSource)
        MyBase.New(ds)
    End Sub

    ''' <summary>
    ''' Failures are handed to ExcepcionSilenciosa, and the method returns Nothing rather than
    ''' throwing.
    ''' </summary>
    Public Overrides Function NewConnection() As DbConnection
        Try
            Return New OdbcConnection()
        Catch ex As Exception
            ex.ExcepcionSilenciosa
        End Try
        Return Nothing
    End Function

    Public Overrides Function NewConnection(log As StringBuilder) As DbConnection
        Dim result As OdbcConnection = CType(NewConnection(), OdbcConnection)
        ' When a log is given, each InfoMessage the driver raises is appended to it as a line for
        ' the life of the connection.
        If log IsNot Nothing Then AddHandler result.InfoMessage, Sub(sender As Object, args As OdbcInfoMessageEventArgs) log.AppendLine(args.Message)
        Return result
    End Function

    Public Overrides Function NewCommand() As DbCommand
        Return New OdbcCommand()
    End Function

    Public Overrides Function NewDataAdapter() As DbDataAdapter
        Return New OdbcDataAdapter()
    End Function

    Public Overrides Function NewDbParameter() As DbParameter
        Return New OdbcParameter()
    End Function

End Class
