' Extends the query grid helper for grids that belong to a data panel, with each override calling
' the base handler before adding panel-aware behaviour. Row double-clicks and the single-column
' menu hand off to the optional application plugin and do nothing extra when no plugin exists. The
' dimension-value menu gains include and exclude filter commands, scoped either to the current
' sheet or to the whole report. Copied data is logged to the export register, and in
' hierarchical-table panels a column drag rebuilds the full visible column order.
Imports System.Windows
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel.Reports
Imports DorsaVel

Namespace BellaLin
    Public Class AnalysisGridViewHelper
        Inherits GridViewHelperForQueries

        Public Sub New(ByVal view As IAnalysisGridView)
            MyBase.New(view)
        End Sub

        Public ReadOnly Property Panel As DataPanel
            Get
                ' The constructor only accepts an IAnalysisGridView, so this cast holds for the
                ' view given to it.
                Return Cast(Of IAnalysisGridView)(View).Panel
            End Get
        End Property

        Public Overrides Sub OnRowDoubleClick(ByVal sender As Object, ByVal e As RowDoubleClickEventArgs)
            MyBase.OnRowDoubleClick(sender, e)
            If Application.Plugin Is Nothing Then
                Return
            End If

            ' When GetRow yields Nothing, the null-conditional on the next line leaves row as
            ' Nothing and the plugin is not called.
            Dim rowView = CType(DataControl.GetRow(e.HitInfo.RowHandle), DataRowView)
            Dim row = rowView?.Row

            If Not row Is Nothing Then
                Application.Plugin.PanelDoubleClick(Panel, row)
            End If
        End Sub

        Protected Overrides Sub EnsureColumnCorrectIndex(col As QueryColumnViewModel, newVisibleIndex As Integer, moveFrom As HeaderPresenterType)
            ' Hierarchical table panels rebuild the whole visible column order and hand it to the query columns
            ' at once.
            If Panel IsNot Nothing AndAlso Panel.Type = PanelType.HierarchicalTable Then
                Dim combination = FirstOrDefaultOfType(Of HierarchicalColumnCombinationViewModel)(DataControl.ColumnsSource)

                ' Sorted by each view model's VisibleIndexCalculated rather than by the grid's own
                ' column order.
                Dim columnsViewModels = From gridColumn As GridColumnBase In VisibleColumns
                                        Select gridColumn,
                                               viewModel = CType(gridColumn.DataContext, QueryColumnViewModel)
                                        Order By viewModel.VisibleIndexCalculated

                Dim oldVisible = columnsViewModels.Select(Function(c) c.viewModel).ToList()

                ' Dragging a header to the right counts the dragged column's old slot, so the
                ' index drops by one before removal: with [A,B,C,D], B at 1 and target 3, the
                ' index becomes 2, and removing then inserting gives [A,C,B,D].
                If moveFrom = HeaderPresenterType.Headers AndAlso newVisibleIndex > oldVisible.IndexOf(col) Then
                    newVisibleIndex -= 1
                End If

                oldVisible.Remove(col)
                oldVisible.Insert(newVisibleIndex, col)
                ' The combination column is replaced, at its own position, by its member column
                ' view models, so the order handed on lists real query columns only.
                If oldVisible.Contains(combination) Then
                    oldVisible.InsertRange(oldVisible.IndexOf(combination), combination.ColumnsViewModels)
                    oldVisible.Remove(combination)
                End If

                col.Columns.EnsureSameVisibleOrder(oldVisible.Select(Function(columnViewModel) columnViewModel.Column).ToList())
            Else
                MyBase.EnsureColumnCorrectIndex(col, newVisibleIndex, moveFrom)
            End If
        End Sub

        Protected Overrides Sub AddSelectionCommandsForDimensionColumn(c As QueryColumn, value As Object, menu As DataControlPopupMenu)
            MyBase.AddSelectionCommandsForDimensionColumn(c, value, menu) 'chek stamdard  selection commads

            If Panel IsNot Nothing AndAlso GridView.AllowChanges Then

                'add command to filter by actual value in excluded values 
                Dim rightParameters As Action(Of Object) = Sub() Panel.ParentReport.Predicados.FilterColumn(c, value, OperatorType.Equal)
                ' Each lambda reads Panel again when the command runs, while c and value are
                ' captured as they were when the menu was built.
                Dim wrongParameters As Action(Of Object) = Sub() Panel.ParentReport.Predicados.FilterColumn(c, value, OperatorType.NotEqual)

                ' The sheet Guid is captured now, so the sheet-scoped filters target the sheet
                ' shown when the menu opened.
                Dim sheetId = Panel.Sheet.Guid
                Dim sheetRightParameter As Action(Of Object) = Sub() Panel.ParentReport.Predicados.FilterColumnInSheet(c, value, OperatorType.Equal, sheetId)
                Dim sheetWrongParameter As Action(Of Object) = Sub() Panel.ParentReport.Predicados.FilterColumnInSheet(c, value, OperatorType.NotEqual, sheetId)

                Dim formatsValue = ExtensionesDeGridColumn.FormatValue(menu.MenuInfo.Column, value)

                Dim sheetOption = New BarButtonItem() With {
                  .Content = String.Format(ValmeZo.Language.Literals.SelectParameterInThisSheet, formatsValue),
                  .Command = New Comando(sheetRightParameter)
                }
                ' Insert positions count earlier insertions: the include pair ends at 2–3 and the
                ' exclude pair at 6–7, so index 6 exists only if the base menu supplied at least
                ' four items.
                menu.Items.Insert(2, sheetOption)
                Dim [option] = New BarButtonItem() With {
                  .Content = String.Format(ValmeZo.Language.Literals.SelectParameterInThisReport, formatsValue),
                  .Command = New Comando(rightParameters)
                }
                menu.Items.Insert(3, [option])

                Dim sheetOptionEx = New BarButtonItem() With {
                  .Content = String.Format(ValmeZo.Language.Literals.ExcludeParameterInThisSheet, formatsValue),
                  .Command = New Comando(sheetWrongParameter)
                }
                menu.Items.Insert(6, sheetOptionEx)
                Dim optionEx = New BarButtonItem() With {
                  .Content = String.Format(ValmeZo.Language.Literals.ExcludeParameterInThisReport, formatsValue),
                  .Command = New Comando(wrongParameters)
                }
                menu.Items.Insert(7, optionEx)
            End If
        End Sub

        Protected Overrides Function CreateDataObjectToCopy(ByVal copyType As CopyTypes) As DataObject
            Dim dataObject = MyBase.CreateDataObjectToCopy(copyType)
            ' When Panel or its Dashboard is Nothing, the copy is registered with a Nothing name.
            ExportRegister.RegisterCopy(dataObject.GetText(), Panel?.Dashboard?.Name)
            Return dataObject
        End Function

        Protected Overrides Sub AddSingleColumnCommands(ByVal e As GridMenuEventArgs, ByVal col As ColumnBase)
            MyBase.AddSingleColumnCommands(e, col)

            If Application.Plugin Is Nothing Then
                Return
            End If

            ' Items are reversed because each one is inserted at 0: [X,Y] becomes [Y,X], and
            ' inserting the separator, then Y, then X, leaves [X,Y,separator] at the top in the
            ' plugin's order.
            Dim items = Application.Plugin.GetRowBarItems(Panel).EmptyIfNull().Reverse().ToList()
            If items.IsNullOrEmpty() Then
                Return
            End If

            e.MenuInfo.Menu.Items.Insert(0, New BarItemSeparator())
            For Each item In items
                e.MenuInfo.Menu.Items.Insert(0, item)
            Next
        End Sub

    End Class
End Namespace
