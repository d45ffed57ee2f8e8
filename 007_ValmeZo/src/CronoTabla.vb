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
