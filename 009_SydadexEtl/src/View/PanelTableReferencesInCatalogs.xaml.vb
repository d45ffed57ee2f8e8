' Shows which of the project's catalogs map one table, as a tree where each catalog node lists the
' columns of its tables with that table's name. The root node rereads the catalog references each
' time its children are read, so the refresh command only needs to drop the project's catalogs and
' ask the root to reload. Picking a column node in the tree sets SelectedColumn, and the change is
' announced through the Clon wrapper kept as DataContext.
Imports System.Windows

Namespace Sydadex.Etl.View
Public Class PanelTableReferencesInCatalogs
    Inherits DorsaVel.Paneles.PanelBase


    Public ReadOnly Property Table As TableOrViewStatementInfo
    Public Property SelectedColumn As ValmeZo.ICommonTableColumn

    ''' <summary>
    ''' The tree root keeps the given table, and DataContext must stay a Clon because the selection
    ''' handler casts it back to one.
    ''' </summary>
    Public Sub New(ByVal t As TableOrViewStatementInfo)
        MyBase.New(ValmeZo.Language.Literals.UsesInCatalogs)
        _Table = t
        InitializeComponent()
        Me.treeViewTable.NodoPadre = New NodeCatalogsWithReference(t)
        Me.DataContext = New DorsaVel.Clon(Me)
        Me.StartSize = New Size(900, 620)
        Me.AcceptIconVisible = False
        Me.MostrarBtnCancelar = False
    End Sub

    ''' <summary>
    ''' Reached from the view through the Clon DataContext and runs UpdateCatalogs with no
    ''' parameter.
    ''' </summary>
    Public ReadOnly Property UpdateCatalogsCommand As New DorsaVel.Comando(AddressOf UpdateCatalogs)

    ''' <summary>
    ''' The project's catalogs are dropped before the refresh so the root's child getter reads them
    ''' again; if the tree has no root, nothing is refreshed.
    ''' </summary>
    Private Sub UpdateCatalogs()
        Me.Table.Project.ForgetCatalogs()
        Me.treeViewTable.NodoPadre?.Actualizar()
    End Sub

    Public Shared Sub Show(ByVal t As TableOrViewStatementInfo)
        DorsaVel.Paneles.VentanaBase.MostrarVentana(New PanelTableReferencesInCatalogs(t))
    End Sub

    ''' <summary>
    ''' Any node that is not a column node, or no selection at all, clears SelectedColumn.
    ''' SelectedColumn is a plain auto property, so the change is raised through the Clon.
    ''' </summary>
    Private Sub TreeViewExtendido_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object))
        If TypeOf e.NewValue Is NodeTableColumn Then
            SelectedColumn = DirectCast(e.NewValue, NodeTableColumn).Column
        Else
            SelectedColumn = Nothing
        End If
        DirectCast(DataContext, DorsaVel.Clon).NotifyPropertyChanged("SelectedColumn")
    End Sub

    ''' <summary>
    ''' The tree's root: the project's catalogs that map the table (read again on each refresh), each with the columns
    ''' its table of that name gives.
    ''' </summary>
    Private Class NodeCatalogsWithReference
        Inherits DorsaVel.Nodo

        Public Sub New(t As TableOrViewStatementInfo)
            MostrarComoPadre = False
            AutoLeerHijos = True
            AutoExpandir = True
            ObtenedorHijos = Function()
                                 ' Cached references are dropped on every read, so each expand or
                                 ' refresh shows the current catalogs.
                                 t.ForgetCatalogReferences()
                                 Return t.CatalogsWithReference
                             End Function
            ConstructorNodos = Function(cat) New NodeCatalogTableColumns(CType(cat, ValmeZo.ICommonCatalog), t)
        End Sub
    End Class

    Private Class NodeCatalogTableColumns
        Inherits DorsaVel.Nodo

        Public Sub New(cat As ValmeZo.ICommonCatalog, t As TableOrViewStatementInfo)
            Texto = cat.Name
            AutoLeerHijos = True
            AutoExpandir = True
            ' Tables are matched by an equivalence test on the name, not by reference. Null table
            ' or column lists count as empty, and if several tables share the name, all their
            ' columns are listed.
            ObtenedorHijos = Function() cat.Tables.EmptyIfNull.OfType(Of ValmeZo.ICommonTable).
                                 Where(Function(table) table.TableName.EsEquivalente(t.Name)).
                                 SelectMany(Function(table) table.Columns.EmptyIfNull)
            ConstructorNodos = Function(column) New DorsaVel.NodeTableColumn(CType(column, ValmeZo.ICommonTableColumn))
        End Sub
    End Class

End Class
End Namespace
