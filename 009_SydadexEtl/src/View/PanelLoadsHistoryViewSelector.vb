' Builds the ribbon buttons from the two view enums at construction. It exposes the choice through
' two dependency properties that bind two-way by default. Each view button sets SelectedView. Each
' sub-view button sets SelectedSubView and then forces SelectedView to Data, so picking a sub-view
' always shows the data.
Imports System.Windows
Imports DevExpress.Xpf.Bars
Imports DorsaVel

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' The ribbon items of PanelLoadsHistory that choose its view (RenreVo, Sql, Data): one button a view, which sets
    ''' SelectedView (bound two-way to the panel's); then one button a sub-view of the data (table, charts, daily
    ''' summary), which sets SelectedSubView and shows the data. StyleSettings names the size the ribbon gives them.
    ''' </summary>
    Public Class PanelLoadsHistoryViewSelector
        Inherits BarLinkContainerItem

        ''' <summary>
        ''' Defaults to Data, so the panel starts on the data until a button or binding changes it.
        ''' </summary>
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

        ''' <summary>
        ''' Table is the sub-view chosen until a button or binding changes it.
        ''' </summary>
        Public Shared ReadOnly SelectedSubViewProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedSubView), GetType(PanelLoadsHistorySubViews), GetType(PanelLoadsHistoryViewSelector),
                                                                                                            New FrameworkPropertyMetadata(PanelLoadsHistorySubViews.Table, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Property SelectedSubView As PanelLoadsHistorySubViews
            Get
                Return GetValue(SelectedSubViewProperty)
            End Get
            Set(value As PanelLoadsHistorySubViews)
                SetValue(SelectedSubViewProperty, value)
            End Set
        End Property

        Public Property StyleSettings As String

        Public Sub New()
            ' Buttons follow each enum's declared order, one per member, captioned with the
            ' member's name, so adding a member adds a button.
            For Each view As PanelLoadsHistoryViews In [Enum].GetValues(GetType(PanelLoadsHistoryViews))
                ' Copying the loop variable gives each lambda its own value to set.
                Dim v = view
                ItemLinks.Add(New BarButtonItem With {.Content = v.ToString, .Command = New Comando(Sub() SelectedView = v)})
            Next
            For Each subView As PanelLoadsHistorySubViews In [Enum].GetValues(GetType(PanelLoadsHistorySubViews))
                Dim s = subView
                ' The sub-view is set before the view, so by the time SelectedView becomes Data
                ' the sub-view is already chosen.
                ItemLinks.Add(New BarButtonItem With {.Content = s.ToString, .Command = New Comando(Sub()
                                                                                                       SelectedSubView = s
                                                                                                       SelectedView = PanelLoadsHistoryViews.Data
                                                                                                   End Sub)})
            Next
        End Sub

    End Class

End Namespace
