' Copies a DevExpress docking layout into the Layout model recursively. Load records the size and
' orientation of one item: panels become terminal entries holding their data panel, and groups
' recurse through CreateLayout for each child. Document panels are unwrapped to the root of their
' nested DockLayoutManager, and their caption and selection become the name and visibility.
Imports ValmeZo
Imports Sydadex.Sql

Namespace BellaLin
Public Module ExtensionesDeLayout

    <Runtime.CompilerServices.Extension>
    Public Sub Load(layout As Layout, base As DevExpress.Xpf.Docking.BaseLayoutItem)
        ' Widths and heights are stored as their ToString text.
        layout.ItemWidth = base.ItemWidth.ToString()
        layout.ItemHeight = base.ItemHeight.ToString()

        If TypeOf base Is DevExpress.Xpf.Docking.LayoutPanel Then
            layout.Orientation = LayoutOrientation.Terminal
            layout.Items = Nothing

            ' El layout de cualquier panel lo tengo que sacar del propio panel que lo contiene
            If TypeOf base Is View.PanelView Then
                layout.DataPanel = DirectCast(base, View.PanelView).Panel
            Else
                ' Only PanelView leaves are supported; any other LayoutPanel raises
                ' NotExpectedException.
                Throw New NotExpectedException()
            End If
        Else
            Dim g = DirectCast(base, DevExpress.Xpf.Docking.LayoutGroup)

            If TypeOf base Is DevExpress.Xpf.Docking.DocumentGroup Then
                layout.Orientation = LayoutOrientation.Sheet
            ElseIf TypeOf base Is DevExpress.Xpf.Docking.TabbedGroup Then
                layout.Orientation = LayoutOrientation.Tabbed
            Else
                ' Plain groups map by orientation: Horizontal gives Horitzontal, and anything else
                ' gives Vertical.
                layout.Orientation = If(g.Orientation = System.Windows.Controls.Orientation.Horizontal, LayoutOrientation.Horitzontal, LayoutOrientation.Vertical)
            End If

            layout.Items = g.Items.
                       Select(Function(i) CreateLayout(i)).
                       ToList()

        End If
    End Sub

    Private Function CreateLayout(i As DevExpress.Xpf.Docking.BaseLayoutItem) As Layout
        Dim res = New Layout

        If TypeOf i Is DevExpress.Xpf.Docking.DocumentPanel Then
            Dim d = DirectCast(i, DevExpress.Xpf.Docking.DocumentPanel)

            ' Content is cast to a DockLayoutManager, so a document panel holding other content
            ' throws.
            Load(res, DirectCast(d.Content, DevExpress.Xpf.Docking.DockLayoutManager).LayoutRoot)
            res.Name = i.Caption
            res.IsVisible = d.IsSelectedItem
        Else
            Load(res, i)
        End If

        Return res
    End Function

End Module
End Namespace
