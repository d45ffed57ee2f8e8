''' <summary>
''' Pairs a table view with the name it is to be materialized under.
''' </summary>
Public Class PendingBulk

    Property Table As DataTableCronoView
    Property MaterializedName As String

    Friend Sub New(ByVal table As DataTableCronoView, ByVal name As String)
        Me.Table = table

        Me.MaterializedName = name
    End Sub
End Class
