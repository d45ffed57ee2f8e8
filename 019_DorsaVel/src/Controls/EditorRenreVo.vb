Imports System.Windows.Data
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports DevExpress.Xpf.Bars

Namespace Controls

    ''' <summary>How the editor reads its text when it builds the context menu.</summary>
    Public Enum RenreVoEditorParserScheme
        TelviZo
        MarkDown
    End Enum

    ''' <summary>The context menu being built, the clicked text position and the word under it.</summary>
    Public Class EditorPopupMenuInfo
        Public Property Menu As PopupMenu
        Public Property Position As System.Drawing.Point
        Public Property Text As String
    End Class

    ''' <summary>
    ''' The RenreVo code editor: the Alternet text editor with the SQL text as a bindable property, the catalog and
    ''' engine context the code is read against, and a context menu with the commands of the statement under the click.
    ''' </summary>
    Public Class EditorRenreVo
        Inherits Alternet.Editor.Wpf.TextEditor

        ''' <summary>A piece of code and the statements parsed from it; currentLine is the 1-based line the user is on.</summary>
        Public Class CodeBlock
            Private _instructions As IEnumerable(Of IStatement)
            Private parsed As Boolean

            Public Sub New(code As String, startIndex As Integer, currentLine As Integer)
                Me.Code = code
                Me.StartIndex = startIndex
                Me.CurrentLine = currentLine
            End Sub

            Public ReadOnly Property Code As String
            Public ReadOnly Property StartIndex As Integer
            Public ReadOnly Property CurrentLine As Integer
            Public Property EngineContext As EngineContext

            ''' <summary>Nothing when the code does not parse.</summary>
            Public ReadOnly Property Instructions As IEnumerable(Of IStatement)
                Get
                    If Not parsed Then
                        parsed = True
                        Try
                            _instructions = GenerateInstructions()
                        Catch ex As Exception
                            _instructions = Nothing
                        End Try
                    End If
                    Return _instructions
                End Get
            End Property

            Protected Overridable Function GenerateInstructions() As IEnumerable(Of IStatement)
                If EngineContext Is Nothing OrElse String.IsNullOrWhiteSpace(Code) Then Return Nothing
                Return ParseAction.Parse(Code, EngineContext).OfType(Of IStatement).ToList
            End Function
        End Class

        Public Shared ReadOnly SQLProperty As DependencyProperty = DependencyProperty.Register("SQL", GetType(String), GetType(EditorRenreVo),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSqlChanged))
        Public Shared ReadOnly CatalogProperty As DependencyProperty = DependencyProperty.Register("Catalog", GetType(ICommonCatalog), GetType(EditorRenreVo))
        Public Shared ReadOnly EngineContextProperty As DependencyProperty = DependencyProperty.Register("EngineContext", GetType(EngineContext), GetType(EditorRenreVo))

        Public Event ModifiedChanged As EventHandler
        Public Event SourceStateChanged()

        Private updatingSql As Boolean
        Private lastModified As Boolean

        Public Property SQL As String
            Get
                Return GetValue(SQLProperty)
            End Get
            Set(value As String)
                SetValue(SQLProperty, value)
            End Set
        End Property

        Public Property Catalog As ICommonCatalog
            Get
                Return GetValue(CatalogProperty)
            End Get
            Set(value As ICommonCatalog)
                SetValue(CatalogProperty, value)
            End Set
        End Property

        Public Property EngineContext As EngineContext
            Get
                Return GetValue(EngineContextProperty)
            End Get
            Set(value As EngineContext)
                SetValue(EngineContextProperty, value)
            End Set
        End Property

        Public Property ParserScheme As RenreVoEditorParserScheme = RenreVoEditorParserScheme.TelviZo

        Private Shared Sub OnSqlChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim editor = DirectCast(d, EditorRenreVo)
            If Not editor.updatingSql AndAlso editor.Text <> If(CStr(e.NewValue), String.Empty) Then
                editor.Text = If(CStr(e.NewValue), String.Empty)
                editor.Source.Modified = False
                editor.NotifyTextState()
            End If
        End Sub

        Public Function SelectedText() As String
            Return If(Selection.IsEmpty, String.Empty, Selection.SelectedText)
        End Function

        ''' <summary>Writes the text back to SQL and raises ModifiedChanged / SourceStateChanged after an edit or a caret move.</summary>
        Private Sub NotifyTextState()
            If Source.Modified AndAlso SQL <> Text Then
                updatingSql = True
                SetCurrentValue(SQLProperty, Text)
                updatingSql = False
            End If
            If lastModified <> Source.Modified Then
                lastModified = Source.Modified
                RaiseEvent ModifiedChanged(Me, EventArgs.Empty)
            End If
            RaiseEvent SourceStateChanged()
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            NotifyTextState()
        End Sub

        Protected Overrides Sub OnTextInput(e As TextCompositionEventArgs)
            MyBase.OnTextInput(e)
            NotifyTextState()
        End Sub

        Protected Overrides Sub OnMouseRightButtonUp(e As MouseButtonEventArgs)
            MyBase.OnMouseRightButtonUp(e)
            Dim info As New EditorPopupMenuInfo With {.Menu = New PopupMenu, .Position = Position, .Text = GetTextAt(Position)}
            OnPreparePopupMenu(info)
            If info.Menu.Items.Count > 0 Then
                Dim popup As New Popup With {.Child = info.Menu, .PlacementTarget = Me, .Placement = PlacementMode.MousePoint, .StaysOpen = False}
                popup.IsOpen = True
                e.Handled = True
            End If
        End Sub

        ''' <summary>The base menu: the commands of the statements of the whole text at the clicked line.</summary>
        Protected Overridable Sub OnPreparePopupMenu(menuInfo As EditorPopupMenuInfo)
            If menuInfo.Menu.Items.Count = 0 AndAlso ParserScheme = RenreVoEditorParserScheme.TelviZo Then
                Dim block As New CodeBlock(Text, 0, menuInfo.Position.Y + 1) With {.EngineContext = EngineContext}
                For Each cmd In GetCodeBlockCommands(block)
                    menuInfo.Menu.Items.Add(DXFunctions.CrearBarItem(cmd))
                Next
            End If
        End Sub

        ''' <summary>The commands of each statement of the block: flat for a single one, a submenu per statement otherwise.</summary>
        Protected Function GetCodeBlockCommands(block As CodeBlock) As IEnumerable(Of Comando)
            If block IsNot Nothing AndAlso block.EngineContext Is Nothing Then block.EngineContext = EngineContext
            Dim instructions = If(block?.Instructions, Enumerable.Empty(Of IStatement)).ToList
            If instructions.Count = 1 Then Return GetInstructionCommands(instructions(0), block).ToList
            Return instructions.Select(Function(i) New Comando(If(i.RenreVo, String.Empty).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault, GetInstructionCommands(i, block).ToList)).ToList
        End Function

        ''' <summary>The commands offered for one statement; the base offers none.</summary>
        Protected Overridable Function GetInstructionCommands(i As IStatement, containerCodeBlock As CodeBlock) As IEnumerable(Of Comando)
            Return Enumerable.Empty(Of Comando)
        End Function

    End Class

    Public Module ExtensionesDeEditorRenreVo

        ''' <summary>
        ''' The fenced code block (``` lines) of a markdown text that holds the given position, or Nothing; StartIndex is the
        ''' fence's line, CurrentLine the position's line counted from the first code line (1-based).
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function FindMarkdownCodeBlockAt(text As String, position As System.Drawing.Point) As EditorRenreVo.CodeBlock
            Dim lines = If(text, String.Empty).Replace(vbCrLf, vbLf).Split(ChrW(10))
            Dim openFence = -1
            For i = 0 To lines.Length - 1
                If Not lines(i).TrimStart.StartsWith("```") Then Continue For
                If openFence < 0 Then
                    openFence = i
                Else
                    If position.Y > openFence AndAlso position.Y < i Then
                        Dim code = String.Join(vbCrLf, lines.Skip(openFence + 1).Take(i - openFence - 1))
                        Return New EditorRenreVo.CodeBlock(code, openFence, position.Y - openFence)
                    End If
                    openFence = -1
                End If
            Next
            Return Nothing
        End Function

    End Module

    ''' <summary>A control that holds resources to let go of when its tab or panel closes.</summary>
    Public Interface IUIDisposable
        Sub Dispose()
    End Interface

    ''' <summary>A one-line RenreVo editor with a button beside it (the button runs ButtonCommand with the editor as parameter).</summary>
    Public Class EditorRenreVoWithButton
        Inherits UserControl

        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(EditorRenreVoWithButton),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Shared ReadOnly ButtonCommandProperty As DependencyProperty = DependencyProperty.Register("ButtonCommand", GetType(ICommand), GetType(EditorRenreVoWithButton))

        Private ReadOnly Editor As New EditorRenreVo

        Public Sub New()
            Dim button As New Button With {.Content = "...", .Margin = New Thickness(2, 0, 0, 0)}
            button.SetBinding(Button.CommandProperty, New Binding(NameOf(ButtonCommand)) With {.Source = Me})
            button.CommandParameter = Me
            Editor.SetBinding(EditorRenreVo.SQLProperty, New Binding(NameOf(Text)) With {.Source = Me, .Mode = BindingMode.TwoWay})
            Dim panel As New DockPanel
            DockPanel.SetDock(button, Dock.Right)
            panel.Children.Add(button)
            panel.Children.Add(Editor)
            Content = panel
        End Sub

        Public Property Text As String
            Get
                Return GetValue(TextProperty)
            End Get
            Set(value As String)
                SetValue(TextProperty, value)
            End Set
        End Property

        Public Property ButtonCommand As ICommand
            Get
                Return GetValue(ButtonCommandProperty)
            End Get
            Set(value As ICommand)
                SetValue(ButtonCommandProperty, value)
            End Set
        End Property

        Public Function SelectedText() As String
            Return Editor.SelectedText()
        End Function

        ''' <summary>The editor's undo / redo history (kept per endpoint by the API service editor).</summary>
        Public Function UndoList() As IEnumerable(Of Alternet.Editor.Wpf.IUndoData)
            Return Editor.Source.UndoList
        End Function

        Public Function RedoList() As IEnumerable(Of Alternet.Editor.Wpf.IUndoData)
            Return Editor.Source.RedoList
        End Function

        Public Sub SetUndoList(list As IEnumerable(Of Alternet.Editor.Wpf.IUndoData))
            Editor.Source.UndoList = If(list, Enumerable.Empty(Of Alternet.Editor.Wpf.IUndoData)).ToList
        End Sub

        Public Sub SetRedoList(list As IEnumerable(Of Alternet.Editor.Wpf.IUndoData))
            Editor.Source.RedoList = If(list, Enumerable.Empty(Of Alternet.Editor.Wpf.IUndoData)).ToList
        End Sub

    End Class

End Namespace
