' Extends the RenreVo editor with project-aware behaviour. F12 jumps to a statement named by the
' word at the caret. The context menu offers commands for the statement, Markdown code block or
' display link under the cursor. Statements are parsed through the bound Project by a nested code
' block type. Execution commands build their handler when clicked, using ExecutionOptions or the
' project's defaults. Most menu and navigation features do nothing until Project is set.
Imports Alternet.Editor.Wpf
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles
Imports DevExpress.Xpf.Bars
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media

Namespace Sydadex.Etl.View

    Public Class EditorSqlTelviZo
        Inherits EditorRenreVo
        ''' <summary>
        ''' Supplies the statement parser, the report snippets, name lookup for F12 and the default
        ''' execution options; the menu additions are skipped while it is Nothing.
        ''' </summary>
        Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project", GetType(Proyecto), GetType(EditorSqlTelviZo))

        Public Property Project As Proyecto
            Get
                Return GetValue(ProjectProperty)
            End Get

            Set(value As Proyecto)
                SetValue(ProjectProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Optional; ValidExecutionOptions falls back to the project's defaults when this is
        ''' Nothing.
        ''' </summary>
        Public Shared ReadOnly ExecutionOptionsProperty As DependencyProperty = DependencyProperty.Register("ExecutionOptions", GetType(ProjectExecutionOptions), GetType(EditorSqlTelviZo))

        Public Property ExecutionOptions As ProjectExecutionOptions
            Get
                Return GetValue(ExecutionOptionsProperty)
            End Get

            Set(value As ProjectExecutionOptions)
                SetValue(ExecutionOptionsProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Removes @ and # from the word delimiters, so they stay part of the surrounding word.
        ''' Word lookups such as GetTextAt then return text like "#tmp" whole.
        ''' </summary>
        Public Sub New()
            Lines.DelimiterString = Lines.DelimiterString.Replace("@", String.Empty).Replace("#", String.Empty)
        End Sub

        ''' <summary>
        ''' The lookup runs before the base handler, and the base handler still runs, so F12 is not
        ''' consumed here.
        ''' </summary>
        Protected Overrides Sub OnPreviewKeyDown(e As KeyEventArgs)
            If e.Key = Key.F12 Then
                Dim info = IdentificadorEnLaPosicion(Position)
                If info IsNot Nothing Then
                    Me.AbrirEnEditor(info)
                End If
            End If
            MyBase.OnPreviewKeyDown(e)
        End Sub

        ''' <summary>
        ''' Evaluated each time a command runs, so a change to ExecutionOptions after the menu is
        ''' built still applies.
        ''' </summary>
        Private Function ValidExecutionOptions() As ProjectExecutionOptions
            Return ExecutionOptions.IfIsNull(Function() Project.DefaultExecutionOptions)
        End Function

        ''' <summary>
        ''' A code block whose instructions come from Project.GetStatements rather than the base
        ''' parser, so menus reflect the project's own statement recognition.
        ''' </summary>
        Private Class EtlCodeBlock

            Inherits CodeBlock

            Private ReadOnly Project As Proyecto

            Public Sub New(code As String, startIndex As Integer, currentLine As Integer, p As Proyecto)
                MyBase.New(code, startIndex, currentLine)
                Project = p
            End Sub

            Protected Overrides Function GenerateInstructions() As IEnumerable(Of IStatement)
                Return Project.GetStatements(Code, Nothing).ToList
            End Function

        End Class

        ''' <summary>
        ''' Project commands are added before the base menu items, and the base handler is always
        ''' called at the end. In TelviZo mode: instruction commands for the selected text come
        ''' first. If there are none, the code around the click is used instead. A report-snippet
        ''' submenu is added when nothing is selected.
        ''' </summary>
        Protected Overrides Sub OnPreparePopupMenu(menuInfo As EditorPopupMenuInfo)
            If Project IsNot Nothing Then
                If ParserScheme = RenreVoEditorParserScheme.TelviZo Then
                    Me.AddDefaultInstructionCommandsToPopUp(ValidExecutionOptions, menuInfo.Menu, menuInfo.Text)

                    If menuInfo.Menu.Items.Count = 0 Then

                        'Cuando se pide por el menu contextual, el parseo en la posición actual debe ser más limitado porque 
                        'si está incompleto no lo detecta de forma correcta
                        Dim codeB As CodeBlock = New EtlCodeBlock(Text, 0, menuInfo.Position.Y + 1, Project)
                        ' If parsing from the start of the text yields no instructions, only the
                        ' lines around the click, bounded by blank-line runs, are parsed.
                        If codeB.Instructions Is Nothing Then
                            codeB = FindCodeBlockBetweenLineBreaksAt(menuInfo.Position)
                        End If
                        For Each cmd In GetCodeBlockCommands(codeB)
                            menuInfo.Menu.Items.Add(DXFunctions.CrearBarItem(cmd))
                        Next
                    End If

                    If menuInfo.Text.IsNullOrEmpty AndAlso Not Project.Reports.IsNullOrEmpty() Then
                        ' Each report becomes one submenu item that inserts that report's RenreVo
                        ' lines at the caret.
                        Dim commands = Project.Reports.Select(Function(rep) New Comando(rep.Name, Sub() Source.InsertBlock(rep.RenreVo.Lines.ToArray, True, False), Nothing))
                        Dim reportsMenu As New Comando(Literals.InsertCodeSnippet, commands) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/text_code_colored.png")}
                        menuInfo.Menu.Items.Add(DXFunctions.CrearBarItem(reportsMenu))
                    End If
                ElseIf ParserScheme = RenreVoEditorParserScheme.MarkDown Then
                    Dim codeB = Text.FindMarkdownCodeBlockAt(menuInfo.Position)

                    ' When codeB is Nothing the condition evaluates to Nothing, which VB treats as
                    ' False, so the link branch runs.
                    If codeB?.Code.IsNotNullOrEmpty Then
                        For Each cmd In GetCodeBlockCommands(codeB)
                            menuInfo.Menu.Items.Add(DXFunctions.CrearBarItem(cmd))
                        Next
                    Else
                        Dim line As String = GetLineText(menuInfo.Position.Y)

                        ' Only the first Markdown link on the clicked line is considered.
                        Dim link = line.GetMarkdownLinks.FirstOrDefault

                        If link IsNot Nothing AndAlso link.IsDisplay Then
                            menuInfo.Menu.Items.Add(DXFunctions.CrearBarItem(New Comando(Literals.Properties, Sub() link.EditDisplay(Project.CreateDisplayFileOptions), Nothing)))
                        End If
                    End If

                End If
            End If


            MyBase.OnPreparePopupMenu(menuInfo)
        End Sub

        Private Function FindCodeBlockBetweenLineBreaksAt(point As System.Drawing.Point) As CodeBlock
            Dim currentLine = point.Y
            Dim fragment As New List(Of String)
            Dim numLineBreaks = 0
            While currentLine > 0 AndAlso numLineBreaks < MaxBlockLineBreaks
                Dim line = Lines(currentLine)
                fragment.Insert(0, line)
                If line.IsNullOrEmpty OrElse line = vbCrLf Then
                    numLineBreaks += 1
                Else
                    numLineBreaks = 0
                End If
                currentLine -= 1
            End While

            Dim startLine = fragment.Count
            Dim startIndex = currentLine - 1

            numLineBreaks = fragment.TakeWhileFromEnd(Function(line) line.IsNullOrEmpty OrElse line = vbCrLf).Count

            currentLine = point.Y + 1
            While currentLine < Lines.Count AndAlso numLineBreaks < MaxBlockLineBreaks
                Dim line = Lines(currentLine)
                fragment.Add(line)
                If line.IsNullOrEmpty OrElse line = vbCrLf Then
                    numLineBreaks += 1
                Else
                    numLineBreaks = 0
                End If
                currentLine += 1
            End While

            Return New EtlCodeBlock(String.Join(vbCrLf, fragment), startIndex, startLine, Project)


        End Function


        ''' <summary>
        ''' The word at the point is looked up as a statement name in the project. Without a project
        ''' there is no result.
        ''' </summary>
        Private Function IdentificadorEnLaPosicion(point As System.Drawing.Point) As StatementInfo
            If Project IsNot Nothing Then
                Return Project.FindStatementByName(GetTextAt(point))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Number of consecutive empty lines that ends a block scan in each direction.
        ''' </summary>
        Private Const MaxBlockLineBreaks As Integer = 3

        ''' <summary>
        ''' Execute is always yielded first and ShowDiagram always last. CREATE PROCEDURE statements
        ''' add a DROP for the main identifier's full name. INSERT statements add preview, count and
        ''' statistics commands. Each command creates a fresh execution handler only when clicked.
        ''' </summary>
        Protected Overrides Iterator Function GetInstructionCommands(i As IStatement, containerCodeBlock As CodeBlock) As IEnumerable(Of Comando)
            Yield New Comando(Literals.Execute, Sub() ValidExecutionOptions.CreateExecutionHandler.ExecuteNonQuery(i.RenreVo), Nothing)

            If i.Type = InstructionType.CreateProcedure Then
                Yield New Comando("DROP PROCEDURE", Sub() ValidExecutionOptions.CreateExecutionHandler.ExecuteNonQuery($"DROP PROCEDURE {i.MainIdentifier.FullName}"), Nothing)
            ElseIf i.Type = InstructionType.Insert Then
                ' The queries put a select list in front of the statement's RenreVo text; only
                ' this full-row variant is marked NoTranslate.
                Yield New Comando(Literals.ShowValues, Sub() ValidExecutionOptions.CreateExecutionHandler.ExecuteQuery($"SELECT * {i.RenreVo}".NoTranslate), Nothing) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/view.png")}
                Yield New Comando(Literals.ShowValuesParenthesesOnlyThousandRows, Sub() ValidExecutionOptions.CreateExecutionHandler.ExecuteQuery($"SELECT TOP 1000 * {i.RenreVo}"), Nothing) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/view.png")}
                Yield New Comando(Literals.CountValues, Sub() ValidExecutionOptions.CreateExecutionHandler.ExecuteQuery($"SELECT count(*) {i.RenreVo}"), Nothing)
                Yield New Comando(Literals.ShowStatistics, Sub() PanelDataTableStatistics.ShowDialog(i, ValidExecutionOptions.CreateExecutionHandler.CreateEngineContext), Nothing) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/document_pulse.png")}
            End If

            Yield New Comando(Literals.ShowDiagram, Sub() VentanaBase.MostrarVentana(New PanelDiagram(i, Project)), Nothing)
        End Function

    End Class

End Namespace
