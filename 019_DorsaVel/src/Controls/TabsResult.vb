' Shows a run's result in tabs. The SQL, Messages and Result tabs are fixed, and custom tabs are
' keyed by a piece of data. Source, SQL and Tables share one change callback that rebuilds the SQL
' text, the table grids and the message list together. SelectedTab and the tab control's own
' selection follow each other through two callbacks, each of which acts only on a real change, so
' they do not loop. Tabs are looked up by TabsResultItem, whose equality compares names for fixed
' tabs and Data for custom ones. Because of this, adding a custom tab for the same data replaces
' it.
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Controls

    ''' <summary>
    ''' The result of a run under an editor: the SQL it ran, its messages and the tables it gave, one tab each, plus
    ''' the custom tabs added for a piece of data. SQL, Tables and SelectedTab are bound by default to the properties
    ''' of the same name of the DataContext (the editor's view model); Source, when it is a finished
    ''' <see cref="ExecuteSydadexEtlCodeAction"/>, gives what they leave empty.
    ''' </summary>
    Public Class TabsResult
        Inherits TabControl

        ''' <summary>
        ''' Any change of Source, SQL or Tables calls ShowContent, which redraws all three views
        ''' from the current values.
        ''' </summary>
        Public Shared ReadOnly SourceProperty As DependencyProperty = DependencyProperty.Register(NameOf(Source), GetType(Object), GetType(TabsResult), New FrameworkPropertyMetadata(Nothing, AddressOf OnContentChanged))
        Public Shared ReadOnly SQLProperty As DependencyProperty = DependencyProperty.Register(NameOf(SQL), GetType(String), GetType(TabsResult), New FrameworkPropertyMetadata(Nothing, AddressOf OnContentChanged))
        Public Shared ReadOnly TablesProperty As DependencyProperty = DependencyProperty.Register(NameOf(Tables), GetType(IEnumerable), GetType(TabsResult), New FrameworkPropertyMetadata(Nothing, AddressOf OnContentChanged))
        ''' <summary>
        ''' SelectedTab binds two-way by default, so a tab the user clicks is written back to the
        ''' view model.
        ''' </summary>
        Public Shared ReadOnly SelectedTabProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedTab), GetType(TabsResultItem), GetType(TabsResult),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedTabChanged))

        ''' <summary>
        ''' Keyed by TabsResultItem equality, so a freshly created key for the same data finds the
        ''' existing tab.
        ''' </summary>
        Private ReadOnly Tabs As New Dictionary(Of TabsResultItem, TabItem)
        Private ReadOnly SqlBox As New TextBox With {.IsReadOnly = True, .FontFamily = New FontFamily("Consolas"), .AcceptsReturn = True,
                                                    .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}
        Private ReadOnly MessagesList As New ListBox
        ''' <summary>
        ''' Kept apart from the ListBox so ShowMessages can rebuild the list from scratch when the
        ''' source changes without losing written messages.
        ''' </summary>
        Private ReadOnly WrittenMessages As New List(Of KeyValuePair(Of String, MessageStyle))
        Private ReadOnly ResultPanel As New StackPanel
        Private ShownTables As New List(Of DataTable)

        Public Sub New()
            AddTab(TabsResultItem.SQL, "SQL", SqlBox, Nothing)
            AddTab(TabsResultItem.Messages, ValmeZo.Language.Literals.Messages, MessagesList, Nothing)
            AddTab(TabsResultItem.Result, "Resultado", New ScrollViewer With {.Content = ResultPanel, .VerticalScrollBarVisibility = ScrollBarVisibility.Auto}, Nothing)
            ' These bindings set no Source, so they resolve against the DataContext, normally the
            ' editor's view model.
            SetBinding(SQLProperty, New Binding(NameOf(SQL)))
            SetBinding(TablesProperty, New Binding(NameOf(Tables)))
            SetBinding(SelectedTabProperty, New Binding(NameOf(SelectedTab)))
            ' The fixed tabs are added before any binding can select them, so OnSelectedTabChanged
            ' always finds them in Tabs.
            AddHandler SelectionChanged, AddressOf OnTabSelectionChanged
        End Sub

        ''' <summary>
        ''' What the tabs show: the plugins' options (messages of the run, its own result line...).
        ''' </summary>
        Public Property ViewModel As New TabsResultViewModel

        Public Property Source As Object
            Get
                Return GetValue(SourceProperty)
            End Get
            Set(value As Object)
                SetValue(SourceProperty, value)
            End Set
        End Property

        Public Property SQL As String
            Get
                Return GetValue(SQLProperty)
            End Get
            Set(value As String)
                SetValue(SQLProperty, value)
            End Set
        End Property

        Public Property Tables As IEnumerable
            Get
                Return GetValue(TablesProperty)
            End Get
            Set(value As IEnumerable)
                SetValue(TablesProperty, value)
            End Set
        End Property

        Public Property SelectedTab As TabsResultItem
            Get
                Return GetValue(SelectedTabProperty)
            End Get
            Set(value As TabsResultItem)
                SetValue(SelectedTabProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The rows of the tables shown in the Result tab.
        ''' </summary>
        Public ReadOnly Property RowCount As Integer
            Get
                ' For example, two shown tables with 3 and 5 rows give 8.
                Return ShownTables.Sum(Function(t) t.Rows.Count)
            End Get
        End Property

        Public Sub ClearMessages()
            WrittenMessages.Clear()
            ShowMessages()
        End Sub

        Public Sub WriteMessage(text As String, style As MessageStyle)
            WrittenMessages.Add(New KeyValuePair(Of String, MessageStyle)(text, style))
            ShowMessages()
        End Sub

        Public Sub SetTabVisibility(item As TabsResultItem, visible As Boolean)
            Dim tab As TabItem = Nothing
            ' A key with no tab is ignored.
            If Tabs.TryGetValue(item, tab) Then tab.Visibility = If(visible, Visibility.Visible, Visibility.Collapsed)
        End Sub

        ''' <summary>
        ''' Adds (or replaces) the tab of data, showing content under title, and selects initialSelection.
        ''' </summary>
        Public Sub AddCustomTab(title As String, data As Object, content As Object, initialSelection As TabsResultItem, icon As ImageSource)
            Dim key = TabsResultItem.CreateFromData(data)
            Dim old As TabItem = Nothing
            ' The old TabItem is removed from both Items and the dictionary before AddTab, so the
            ' tab moves to the end with its new title and content.
            If Tabs.TryGetValue(key, old) Then
                Items.Remove(old)
                Tabs.Remove(key)
            End If
            AddTab(key, title, content, icon)
            ' Setting SelectedTab runs OnSelectedTabChanged, which selects the matching TabItem.
            If initialSelection IsNot Nothing Then SelectedTab = initialSelection
        End Sub

        Private Sub AddTab(key As TabsResultItem, title As String, content As Object, icon As ImageSource)
            Dim header As New StackPanel With {.Orientation = Orientation.Horizontal}
            If icon IsNot Nothing Then header.Children.Add(New Image With {.Source = icon, .Width = 16, .Height = 16, .Margin = New Thickness(0, 0, 3, 0)})
            header.Children.Add(New TextBlock With {.Text = title})
            ' The key goes in Tag so that OnTabSelectionChanged can map a clicked tab back to its
            ' TabsResultItem.
            Dim tab As New TabItem With {.Header = header, .Content = content, .Tag = key}
            Tabs(key) = tab
            Items.Add(tab)
        End Sub

        Private Shared Function MessageLine(text As String, style As MessageStyle) As TextBlock
            Dim brush As Brush = Brushes.Black
            ' Error, Warning and Success get their own colours; any other style stays black.
            Select Case style
                Case MessageStyle.Error : brush = Brushes.Firebrick
                Case MessageStyle.Warning : brush = Brushes.DarkOrange
                Case MessageStyle.Success : brush = Brushes.DarkGreen
            End Select
            Return New TextBlock With {.Text = text, .Foreground = brush, .TextWrapping = TextWrapping.Wrap}
        End Function

        Private ReadOnly Property SourceAction As ExecuteSydadexEtlCodeAction
            Get
                Return TryCast(Source, ExecuteSydadexEtlCodeAction)
            End Get
        End Property

        Private Shared Sub OnContentChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, TabsResult).ShowContent()
        End Sub

        ''' <summary>
        ''' SQL and tables of the view model, else of the source run.
        ''' </summary>
        Private Sub ShowContent()
            Dim action = SourceAction
            ' An empty or Nothing SQL falls back to the run's SqlInfo; with no source action the
            ' box is cleared.
            SqlBox.Text = If(String.IsNullOrEmpty(SQL), action?.SqlInfo, SQL)
            Dim tbls = If(Tables, action?.Tables)
            ' OfType keeps only DataTable items. A Tables list holding two tables and a string
            ' shows two grids.
            ShownTables = If(tbls Is Nothing, New List(Of DataTable), tbls.OfType(Of DataTable).ToList)
            ResultPanel.Children.Clear()
            For Each dt In ShownTables
                ResultPanel.Children.Add(New DataGrid With {.ItemsSource = dt.DefaultView, .IsReadOnly = True, .AutoGenerateColumns = True,
                                                            .MaxHeight = 400, .Margin = New Thickness(0, 0, 0, 5)})
            Next
            ShowMessages()
        End Sub

        ''' <summary>
        ''' The messages written to the control, then those of the source run the plugin asks for: the run's own
        ''' result line (ShowWriteMessage) and the messages logged while it ran (ShowProcessMessages).
        ''' </summary>
        Private Sub ShowMessages()
            ' Written messages come first. After them come the run's logged messages, then its
            ' result text, then its exception message, each only when present and allowed.
            Dim lines = WrittenMessages.Select(Function(m) MessageLine(m.Key, m.Value)).ToList
            Dim action = SourceAction
            If action IsNot Nothing Then
                ' Without a view model or a messages plugin, a default plugin view model decides
                ' what is shown.
                Dim plugin = If(ViewModel?.Plugins.OfType(Of ResultMessagesPluginViewModel).FirstOrDefault, New ResultMessagesPluginViewModel)
                If plugin.ShowProcessMessages Then lines.AddRange(action.AllLogMessages.Select(Function(m) MessageLine(m.Text, m.Style)))
                If plugin.ShowWriteMessage AndAlso Not String.IsNullOrEmpty(action.Text) Then lines.Add(MessageLine(action.Text, action.Style))
                If action.Exception IsNot Nothing Then lines.Add(MessageLine(action.ExceptionMessage, MessageStyle.Error))
            End If
            MessagesList.Items.Clear()
            lines.ForEach(Sub(l) MessagesList.Items.Add(l))
        End Sub

        Private Shared Sub OnSelectedTabChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim tr = DirectCast(d, TabsResult)
            Dim tab As TabItem = Nothing
            ' An unknown key or Nothing leaves the current tab selected.
            If e.NewValue IsNot Nothing AndAlso tr.Tabs.TryGetValue(e.NewValue, tab) Then tr.SelectedItem = tab
        End Sub

        Private Sub OnTabSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
            ' SelectionChanged is a routed event, so changes inside the message list or a grid
            ' bubble here too and must be ignored.
            If e.OriginalSource IsNot Me Then Return
            Dim key = TryCast(TryCast(SelectedItem, TabItem)?.Tag, TabsResultItem)
            ' Written only on a real change, which stops this and OnSelectedTabChanged from
            ' setting each other again.
            If key IsNot Nothing AndAlso Not key.Equals(SelectedTab) Then SelectedTab = key
        End Sub

    End Class

End Namespace
