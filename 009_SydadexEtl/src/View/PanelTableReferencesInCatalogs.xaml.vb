Imports System.Windows

Namespace Sydadex.Etl.View
Public Class PanelTableReferencesInCatalogs
    Inherits DorsaVel.Paneles.PanelBase


    Public ReadOnly Property Table As TableOrViewStatementInfo
    Public Property SelectedColumn As ValmeZo.ColumnInfo

    Public Sub New(ByVal t As TableOrViewStatementInfo)
        MyBase.New(ValmeZo.Language.Literals.UsesInCatalogs)
        _Table = t
        InitializeComponent()
        ' Bindings go through this Clon, not the panel, so property changes must be raised on the
        ' Clon.
        Me.DataContext = New DorsaVel.Clon(Me)
        Me.StartSize = New Size(900, 620)
        Me.AcceptIconVisible = False
        Me.MostrarBtnCancelar = False
    End Sub

    Public ReadOnly Property UpdateCatalogsCommand As New DorsaVel.Comando(AddressOf UpdateCatalogs)

    Private Sub UpdateCatalogs()
        ' Forget the catalogs first, then refresh the tree; ?. skips the refresh while the tree
        ' has no parent node.
        Me.Table.Project.ForgetCatalogs()
        Me.treeViewTable.NodoPadre?.Actualizar()
    End Sub

    Public Shared Sub Show(ByVal t As TableOrViewStatementInfo)
        DorsaVel.Paneles.VentanaBase.MostrarVentana(New PanelTableReferencesInCatalogs(t))
    End Sub

    Private Sub TreeViewExtendido_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        If TypeOf e.NewValue Is NodeTableColumn Then
            SelectedColumn = DirectCast(e.NewValue, NodeTableColumn).Column
        Else
            SelectedColumn = Nothing
        End If
        ' Raised on the Clon so the name, description and formula bindings pick up the new column.
        DirectCast(DataContext, DorsaVel.Clon).NotifyPropertyChanged("SelectedColumn")
    End Sub

End Class
End Namespace
