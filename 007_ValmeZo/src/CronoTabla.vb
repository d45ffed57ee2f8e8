''' <summary>
''' Esta es la clase del cursor que gestiona las filas correspondientes. 
''' Recordar que en SQL no es propio de este lenguaje dada su orientación
''' a trabajar por conjuntos no por elementos. Sin embargo a veces es 
''' necesario utilizar el cursor para hacer una determinada operación
''' fila a fila.
''' Es equivalente al DataReader pero un poco más rico para declarar variables.
''' </summary>
Public Class CronoTabla
    Inherits List(Of Object)
    Public Property DataTable As DataTable

    ''' <summary>
    ''' table must not be Nothing. Each row is wrapped in a CronoFila in row order, and the
    ''' source table is kept.
    ''' </summary>
    Public Sub New(table As DataTable)
        Me.DataTable = table
        For Each fila As DataRow In table.Rows
            Me.Add(New CronoFila(fila))
        Next
    End Sub

End Class

''' <summary>
''' Wraps a DataRow so its columns can be read late-bound by name.
''' </summary>
Public Class CronoFila
    Inherits Dynamic.DynamicObject

    Public Sub New(row As DataRow)
        Me._row = row
    End Sub
    Private _row As DataRow

    ''' <summary>
    ''' Allows Dim value = DynamicRow.ColumnName
    ''' </summary>
    Public Overrides Function TryGetMember(binder As Dynamic.GetMemberBinder, ByRef result As Object) As Boolean
        result = Nothing
        ' Always returns True, so reading a missing column or a DBNull value yields Nothing rather
        ' than a late-binding error.
        If _row.Table.Columns.Contains(binder.Name) AndAlso Not _row.IsNull(binder.Name) Then result = _row(binder.Name)
        Return True
    End Function
End Class
