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
    ''' The script is returned whatever the context's dialect is; any limit to SQL Server is not
    ''' checked at this point.
    ''' </summary>
    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        Return EmbeddedResources.Transactions
    End Function

End Class
