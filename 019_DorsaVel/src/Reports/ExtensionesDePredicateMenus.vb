Imports System.Runtime.CompilerServices
Imports System.Windows.Media
Imports ValmeZo
Imports ValmeZo.Language
Imports DevExpress.Xpf.Bars

''' <summary>
''' The menus of a filter of a report (a predicate shown as a ribbon button) and of its filter
''' area: enable or disable it, choose the sheets it filters, delete it, find its business item in
''' the catalog tree. Panel filters (isPanelFilter) have no sheet choice. Read-only: no menu items.
''' </summary>
Public Module ExtensionesDePredicateMenus

    <Extension>
    Public Function SimplifiedPopupMenuItems(p As PredicateBase, isReadOnly As Boolean, sheet As ISheet, isPanelFilter As Boolean, linksControl As Object) As IEnumerable(Of BarItem)
        Dim items As New List(Of BarItem)
        If isReadOnly OrElse p Is Nothing Then Return items
        items.Add(Item(If(p.IsEnabled, Literals.DisableFilter, Literals.EnableFilter), Sub() p.IsEnabled = Not p.IsEnabled))
        Dim sheetGuid = TryCast(sheet, Sheet)?.Guid
        If Not isPanelFilter AndAlso sheetGuid IsNot Nothing Then
            items.Add(New BarItemSeparator())
            items.Add(Item(Literals.FilterOnAllSheets, Sub() p.SheetFilterMode = SheetFilterMode.Global))
            items.Add(Item(Literals.FilterOnlyOnThisSheet,
                           Sub()
                               p.SheetFilterMode = SheetFilterMode.NotGlobal
                               p.SheetsFiltered = {sheetGuid}
                           End Sub))
            If p.SheetFilterMode <> SheetFilterMode.Global AndAlso p.SheetsFiltered.EmptyIfNull.Contains(sheetGuid) Then
                items.Add(Item(Literals.DoNotFilterOnThisSheet, Sub() p.SheetsFiltered = p.SheetsFiltered.Where(Function(g) g <> sheetGuid).ToList()))
            End If
        End If
        items.Add(New BarItemSeparator())
        items.Add(Item(Literals.DeleteFilter, Sub() p.Delete()))
        Return items
    End Function

    <Extension>
    Public Function CreatePopupMenu(p As PredicateBase, isReadOnly As Boolean, sheet As ISheet, isPanelFilter As Boolean, linksControl As Object) As PopupMenu
        Dim menu As New PopupMenu
        menu.Items.AddRange(p.SimplifiedPopupMenuItems(isReadOnly, sheet, isPanelFilter, linksControl))
        Return menu
    End Function

    ''' <summary>The menu of a filter area: enable, disable or delete all the filters that apply to the sheet.</summary>
    <Extension>
    Public Function CreateFirstLevelPopupMenu(mp As MultiPredicate, isPanelFilter As Boolean, sheet As ISheet) As PopupMenu
        Dim menu As New PopupMenu
        Dim filters = Function() mp.Predicados.Where(Function(x) isPanelFilter OrElse CBool(x.AppliesTo(sheet))).ToList()
        menu.Items.Add(Item(Literals.EnableFilter, Sub() filters().ForEach(Sub(x) x.IsEnabled = True)))
        menu.Items.Add(Item(Literals.DisableFilter, Sub() filters().ForEach(Sub(x) x.IsEnabled = False)))
        menu.Items.Add(New BarItemSeparator())
        menu.Items.Add(Item(Literals.DeleteFilter, Sub() filters().ForEach(Sub(x) x.Delete())))
        Return menu
    End Function

    ''' <summary>
    ''' Selects, in the catalog tree of the window of the filter button, the node of the filter's
    ''' business item.
    ''' </summary>
    <Extension>
    Public Sub LocalizeBusinessItemOnCatalog(p As PredicateBase, linksControl As Object)
        Dim bi = TryCast(p, Predicate)?.BusinessItem
        Dim window = System.Windows.Window.GetWindow(TryCast(linksControl, DependencyObject))
        If bi Is Nothing OrElse window Is Nothing Then Return
        For Each tree In Descendants(window).OfType(Of TreeViewExtendido)()
            For Each root In tree.Items.OfType(Of Nodo)()
                Dim node = root.SelectNode(Of NodeBusinessItemView)(Function(n) n.Objeto IsNot Nothing AndAlso n.Objeto.Guid = bi.Guid)
                If node IsNot Nothing Then Return
            Next
        Next
    End Sub

    Private Function Item(text As String, action As Action) As BarButtonItem
        Return New BarButtonItem With {.Content = text, .Command = New Comando(Sub() action())}
    End Function

    Private Iterator Function Descendants(d As DependencyObject) As IEnumerable(Of DependencyObject)
        For i = 0 To VisualTreeHelper.GetChildrenCount(d) - 1
            Dim c = VisualTreeHelper.GetChild(d, i)
            Yield c
            For Each x In Descendants(c)
                Yield x
            Next
        Next
    End Function

End Module
