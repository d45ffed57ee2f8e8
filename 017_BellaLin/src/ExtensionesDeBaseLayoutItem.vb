' Flattens a docking layout tree into its leaf panels. Groups are walked recursively, depth first
' in item order, and each non-group item is cast to LayoutPanel, so any other item type throws
' InvalidCastException.
Namespace BellaLin
Public Module ExtensionesDeBaseLayoutItem

    <Runtime.CompilerServices.Extension()>
    Public Iterator Function Terminals(item As DevExpress.Xpf.Docking.BaseLayoutItem) As IEnumerable(Of DevExpress.Xpf.Docking.LayoutPanel)
        If TypeOf item Is DevExpress.Xpf.Docking.LayoutGroup Then
            Dim group = DirectCast(item, DevExpress.Xpf.Docking.LayoutGroup)

            For Each it In group.Items
                For Each t In Terminals(it)
                    Yield t
                Next
            Next
        Else
            Yield DirectCast(item, DevExpress.Xpf.Docking.LayoutPanel)
        End If

    End Function

End Module
End Namespace
