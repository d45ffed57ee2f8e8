''' <summary>
''' Representa las transacciones activas en la base de datos.
''' <list type="bullet">
''' <item><term>Es una vista de <c>SYS.DM_TRAN_ACTIVE_TRANSACTIONS</c></term></item>
''' <item><term>Disponible para <c>SQL-Server</c></term></item>
''' </list>
''' </summary>
<Name(CronoViewName.Transactions)>
Public Class TransactionsCronoView : Implements ICronoView, DatabaseCronoView

    ''' <summary>
    ''' The columns the script returns, as the CronoViews enum of this view lists them.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return [Enum].GetNames(GetType(CronoViews.Transactions))
        End Get
    End Property

    ''' <summary>
    ''' The script is returned whatever the context's dialect is; any limit to SQL Server is not
    ''' checked at this point.
    ''' </summary>
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.Transactions
    End Function

End Class
