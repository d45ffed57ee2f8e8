Imports System.Windows
Imports DevExpress.Xpf.Bars
Imports DorsaVel

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' The ribbon items of PanelLoadsHistory that choose its view (RenreVo, Sql, Data): one button a view, which sets
    ''' SelectedView (bound two-way to the panel's). StyleSettings names the size the ribbon gives them.
    ''' </summary>
    Public Class PanelLoadsHistoryViewSelector
        Inherits BarLinkContainerItem

        Public Shared ReadOnly SelectedViewProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedView), GetType(PanelLoadsHistoryViews), GetType(PanelLoadsHistoryViewSelector),
                                                                                                         New FrameworkPropertyMetadata(PanelLoadsHistoryViews.Data, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Property SelectedView As PanelLoadsHistoryViews
            Get
                Return GetValue(SelectedViewProperty)
            End Get
            Set(value As PanelLoadsHistoryViews)
                SetValue(SelectedViewProperty, value)
            End Set
        End Property

        Public Property StyleSettings As String

        Public Sub New()
            For Each view As PanelLoadsHistoryViews In [Enum].GetValues(GetType(PanelLoadsHistoryViews))
                Dim v = view
                ItemLinks.Add(New BarButtonItem With {.Content = v.ToString, .Command = New Comando(Sub() SelectedView = v)})
            Next
        End Sub

    End Class

End Namespace
