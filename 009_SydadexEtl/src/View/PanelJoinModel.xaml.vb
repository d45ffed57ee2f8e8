' Edits a join between two tables. The columns selected in the first list become the join's using
' columns, and the columns selected in the second list become table 2's primary key. Both
' selections are read from, and written to, the list controls' SelectedItems as column names. On
' load, the selections are filled from the join and from table 2's current primary keys. On save,
' the second list's selection is written back as IsPk flags before the base save runs.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.Paneles
Imports System.Drawing
Imports System.Windows
Imports DevExpress.Xpf.Grid
Imports DorsaVel
Imports DevExpress.Xpf.Editors

Namespace Sydadex.Etl.View

Partial Public Class PanelJoinModel
    Inherits PanelBase

    Public ReadOnly Property Table1Label As String = $"{Literals.Table} 1"
    Public ReadOnly Property Table2Label As String = $"{Literals.Table} 2"

    ''' <summary>
    ''' Pks para conmutar las columnas
    ''' </summary>
    ''' <remarks></remarks>
    <ModelProperty>
    Public Property UsingColumnsTable As IEnumerable(Of String)
        Get
            ' Returns the names of the selected rows in the order they appear in the selection;
            ' the setter rebuilds that selection from names.
            Return DirectCast(ListaTabla1.SelectedItems, List(Of Object)).Cast(Of ICommonTableColumn).Select(Function(col) col.Name).ToList
        End Get
        Set(value As IEnumerable(Of String))
            SetSelectedColumns(value, Table1.Columns, DirectCast(ListaTabla1.SelectedItems, List(Of Object)))
        End Set
    End Property

    ''' <summary>
    ''' Pks para conmutar las columnas
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Table2Pk As IEnumerable(Of String)
        Get
            Return DirectCast(ListaTabla2.SelectedItems, List(Of Object)).Cast(Of ICommonTableColumn).Select(Function(col) col.Name).ToList
        End Get
        Set(value As IEnumerable(Of String))
            SetSelectedColumns(value, Table2.Columns, DirectCast(ListaTabla2.SelectedItems, List(Of Object)))
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the selection in the given order, using the column whose name is equivalent to each
    ''' value. Passing Nothing leaves the selection empty.
    ''' </summary>
    Private Sub SetSelectedColumns(values As IEnumerable(Of String), allColumns As IEnumerable(Of ICommonTableColumn), list As List(Of Object))
        list.Clear()
        If values IsNot Nothing Then
            For Each value In values
                list.Add(allColumns.FirstOrDefault(Function(column) column.Name.EsEquivalente(value)))
            Next
        End If
    End Sub

    Public ReadOnly Property Table1AliasWithFullName As String
        Get
            ' The alias label comes from the bulk action's identifier for the table, not from the
            ' table model itself.
            Return BulkAction.GetIdentifier(Table1).AliasWithFullName
        End Get
    End Property

    Public ReadOnly Property Table2AliasWithFullName As String
        Get
            Return BulkAction.GetIdentifier(Table2).AliasWithFullName
        End Get
    End Property

    Public ReadOnly Property Table1 As TableModel
    Public ReadOnly Property Table2 As TableModel

    Private ReadOnly Property BulkAction As BulkAction


    ''' <summary>
    ''' El join que estamos editando
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly Join As JoinModel

    Private Sub New(join As JoinModel, table1 As TableModel, table2 As TableModel, bulkAction As BulkAction)
        MyBase.New("JOIN")
        InitializeComponent()
        Me.BulkAction = bulkAction
        Me.Join = join
        Me.Table1 = table1
        Me.Table2 = table2
        StartSize = New System.Windows.Size(700, 520)
        AcceptIconVisible = False
        EstablecerViewModel(join, False)
    End Sub

    Public Sub OnLoaded() Handles Me.Loaded
        ' The selections are filled only after the panel has loaded, from the join's saved using
        ' columns and from table 2's current primary keys.
        UsingColumnsTable = Join.UsingColumnsTable
        Table2Pk = PrimaryKeys(Table2)
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' Every column of table 2 is reset, not only the selected ones. For example, with
        ' selection {"ID"}, a column named "id" gets IsPk True and every other column gets False.
        ' A table with no columns does nothing here.
        Table2.Columns.EmptyIfNull.ForEach(Sub(col)
                                               col.IsPk = Table2Pk.ContainsInsensitive(col.Name)
                                           End Sub)
        Return MyBase.GuardarCambios()
    End Function

    ''' <summary>
    ''' Returns whether the window was accepted; the join and table 2 are changed only through
    ''' GuardarCambios.
    ''' </summary>
    Public Shared Function Show(join As JoinModel, table1 As TableModel, table2 As TableModel, bulkAction As BulkAction) As Boolean
        Return VentanaBase.MostrarVentana(New PanelJoinModel(join, table1, table2, bulkAction))
    End Function
End Class

End Namespace
