' Lists the row descriptions of one table in a dialog titled with the table's full name.
' Double-clicking an item opens PanelEditTableRow for that row against the same table.
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Public Class PanelRowsDescriptions
    Inherits PanelBase

    ReadOnly Property RowsDescriptions As IEnumerable(Of RowDescription)
    Private ReadOnly Table As TableInfo

    Private Sub New(rowsDescriptions As IEnumerable(Of RowDescription), table As TableInfo)
        MyBase.New(table.FullTableName)
        InitializeComponent()
        Me.Table = table
        _RowsDescriptions = rowsDescriptions
        DataContext = New Clon(Me)
        AcceptIconVisible = False
    End Sub

    ''' <summary>
    ''' The command receives the double-clicked RowDescription as its parameter, and the TableInfo
    ''' stored by the constructor is passed along with it.
    ''' </summary>
    ReadOnly Property OnItemDoubleClickCommand As New Comando(Sub(a As RowDescription) OnItemDoubleClick(a))
    Private Sub OnItemDoubleClick(item As RowDescription)
        PanelEditTableRow.Show(item, Table)
    End Sub

    Shared Sub Show(rowDescriptions As IEnumerable(Of RowDescription), table As TableInfo)
        Call New PanelRowsDescriptions(rowDescriptions, table).ShowDialog()
    End Sub
End Class
End Namespace
