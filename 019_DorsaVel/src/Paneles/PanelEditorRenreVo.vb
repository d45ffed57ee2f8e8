' Builds the editor over the options' text, with an optional information line above it, and
' focuses the editor once the window loads. GuardarCambios checks the text on accept, and
' returning False keeps the window open. Show turns the outcome into a PanelResult. EditQuery
' builds on Show to turn query objects into text and back.
Imports DorsaVel.Controls

Namespace Paneles

    ''' <summary>
    ''' Edits a piece of RenreVo code in an EditorRenreVo; the text is validated on accept (options.Validation, or a parse
    ''' through the engine context for every validation type but Manual/Undefined).
    ''' </summary>
    Public Class PanelEditorRenreVo
        Inherits PanelBase

        Private ReadOnly Options As PanelEditorRenreVoOptions
        Private ReadOnly Context As EngineContext
        Private ReadOnly Editor As New EditorRenreVo With {.MinHeight = 250, .MinWidth = 500}

        Private Sub New(options As PanelEditorRenreVoOptions, context As EngineContext)
            ' NameOfCreate, when set, replaces the default title.
            MyBase.New(If(options.NameOfCreate, Literals.EditQuery))
            Me.Options = options
            Me.Context = context
            ' The editor gets the same context that validation parses with.
            Editor.EngineContext = context
            Editor.Text = If(options.RenreVo, String.Empty)
            Dim panel As New DockPanel With {.Margin = New Thickness(4)}
            If Not String.IsNullOrEmpty(options.InformationText) Then
                Dim info As New TextBlock With {.Text = options.InformationText, .TextWrapping = TextWrapping.Wrap, .Margin = New Thickness(0, 0, 0, 4)}
                DockPanel.SetDock(info, Dock.Top)
                panel.Children.Add(info)
            End If
            panel.Children.Add(Editor)
            Items.Add(panel)
            ' The options decide which buttons appear.
            MostrarBtnAceptar = options.ShowAcceptButton
            MostrarBtnCancelar = options.ShowCancelButton
            AddHandler Loaded, Sub() Editor.Focus()
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            ' A custom validation takes precedence, and no parse is attempted when one is set. A
            ' Nothing result counts as valid. The message shown is the result's message, or else
            ' its exception's message.
            If Options.Validation IsNot Nothing Then
                Dim result = Options.Validation(Editor.Text)
                If result IsNot Nothing AndAlso Not result.IsValid Then
                    UserInteraction.Box(If(result.Message, result.Exception?.Message))
                    Return False
                End If
            ElseIf Context IsNot Nothing AndAlso Options.ValidateCodeType <> RenreVoValidationType.Manual AndAlso
                   Options.ValidateCodeType <> RenreVoValidationType.Undefined AndAlso Not String.IsNullOrWhiteSpace(Editor.Text) Then
                Try
                    ' Parse's result is enumerated to the end with ToList, so errors raised while
                    ' enumerating are caught here. The parse is skipped when there is no context,
                    ' the text is blank, or the type is Manual or Undefined.
                    ParseAction.Parse(Editor.Text, Context).ToList()
                Catch ex As Exception
                    UserInteraction.Box(ex.Message)
                    Return False
                End Try
            End If
            Return True
        End Function

        Public Shared Function Show(options As PanelEditorRenreVoOptions) As PanelResult(Of String)
            Return Show(options, Nothing)
        End Function

        ''' <summary>The edited text; IsAccepted is False when the dialog was cancelled.</summary>
        Public Shared Function Show(options As PanelEditorRenreVoOptions, context As EngineContext) As PanelResult(Of String)
            ' Nothing options are replaced by defaults, so the constructor always has options to
            ' read.
            Dim p As New PanelEditorRenreVo(If(options, New PanelEditorRenreVoOptions), context)
            ' On accept, the editor's current text is returned. Otherwise, PanelResult.Cancelled
            ' is returned.
            Return If(VentanaBase.MostrarVentana(p), New PanelResult(Of String)(p.Editor.Text, True), PanelResult(Of String).Cancelled)
        End Function

        ''' <summary>Edits a query (property editors): the new query, or the same one when cancelled.</summary>
        Public Shared Function EditQuery(query As Object, context As EngineContext) As Object
            ' The existing query is turned into text through a late-bound RenreVo() call on the
            ' Object, and the text is validated as a query.
            Dim result = Show(New PanelEditorRenreVoOptions With {.RenreVo = If(query Is Nothing, Nothing, CStr(query.RenreVo())), .ValidateCodeType = RenreVoValidationType.Query}, context)
            If Not result.IsAccepted Then Return query
            ' Accepting blank text gives Nothing, which clears the query. Any other text is
            ' converted with ToCronoConsulta.
            Return If(String.IsNullOrWhiteSpace(result.Value), Nothing, result.Value.ToCronoConsulta())
        End Function

    End Class

End Namespace
