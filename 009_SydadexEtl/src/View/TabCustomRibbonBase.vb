' A list of ribbon bar items that share the DataContext of a tab.
Imports DevExpress.Xpf.Bars
Imports DorsaVel

Namespace Sydadex.Etl.View
    Public Class TabCustomRibbonBase
        Inherits List(Of BarItem)
        Private WithEvents Tab As TabBase
        Public Sub New()
        End Sub
        Public Sub New(tab As TabBase)
            Me.Tab = tab
        End Sub
        ''' <summary>
        ''' Each DataContext change of the tab is copied to every item in the list.
        ''' </summary>
        Protected Sub ActualizarDataContext() Handles Tab.DataContextChanged
            For Each barItem In Me
                barItem.DataContext = Tab.DataContext
            Next
        End Sub
    End Class
End Namespace
