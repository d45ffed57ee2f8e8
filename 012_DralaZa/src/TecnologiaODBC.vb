Imports ValmeZo
Imports System.Text
Imports Sydadex.Sql
Imports System.Data.Odbc
Imports System.Data.Common

<MarkAttribute(DataProviderType.ODBC)>
Public Class TecnologiaODBC
    Inherits Tecnologia


    ''' <summary>
    ''' Si no hay instalada ninguna versión del 2003 o posteriores, usaremos este
    ''' si Office 12.0 ( 2007 ) no está presente dará errores
    ''' </summary>
    Public Const DefaultExcelDriver As String = "{Microsoft Excel Driver (*.xls, *.xlsx, *.xlsm, *.xlsb)}"
    ''' <summary>
    ''' Nueva conexión
    ''' </summary>
    ''' <returns>Nueva conexión</returns>
    Public Overrides Function NewConnection() As DbConnection
        ' Any exception while creating the connection is swallowed, and Nothing is returned.
        Try
            Return New OdbcConnection()
        Catch ex As Exception
            ex.ExcepcionSilenciosa()
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Nueva conexión
    ''' </summary>
    ''' <returns>Nueva conexión</returns>
    Public Overrides Function NewConnection(log As StringBuilder) As DbConnection
        Dim con As OdbcConnection = CType(NewConnection(), OdbcConnection)

        If log IsNot Nothing Then
            ' Server info messages are appended to log for the whole life of the connection,
            ' and the handler keeps log referenced.
            AddHandler con.InfoMessage, Sub(sender, args) log.AppendLine(args.Message)

        End If
        Return con
    End Function

    Public Overrides Function NewCommand() As DbCommand
        Return New OdbcCommand
    End Function
    Public Overrides Function NewDataAdapter() As DbDataAdapter
        Return New OdbcDataAdapter
    End Function
    Public Overrides Function NewDbParameter() As DbParameter
        Return New OdbcParameter
    End Function


End Class
