' Shows a block of text in a panel set up from a PanelTextOptions object, and offers a command
' that copies the text to the clipboard. Each shared Show overload builds options and ends in the
' one that opens the panel through VentanaBase.MostrarVentana. The title-and-text form always
' opens read-only, and the text-only form does so unless told otherwise.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.Paneles.PanelTexto

Namespace Paneles
Partial Public Class PanelTexto
    Inherits PanelBase

    Public Property Texto As String
    Public Property EsReadOnly As Boolean
    Public Property UseTextWrap As Boolean
    Public Property ShowHorizontalScrollBar As Boolean
    Public Property ShowVerticalScrollBar As Boolean
    Public Property AdditionalCommands As IEnumerable(Of CommandWithCommandInfo)

    Public Sub New(ByVal text As String, options As PanelTextOptions)
        MyBase.New(options.Title)
        InitializeComponent()
        If Not options.AdditionalCommands.IsNullOrEmpty Then
            ' Each extra command is paired with a Sub that closes this panel. ToList builds the
            ' wrappers once. With no commands the property stays Nothing.
            AdditionalCommands = options.AdditionalCommands.Select(Function(c) New CommandWithCommandInfo(c, Sub() Me.Close)).ToList()
        End If
        Texto = text
        EsReadOnly = options.IsReadOnly
        UseTextWrap = options.UseTextWrap
        ' An empty size leaves StartSize as the base class set it.
        If Not options.Size.IsEmpty Then
            StartSize = options.Size
        End If
        ShowHorizontalScrollBar = options.ShowHorizontalScrollBar
        ShowVerticalScrollBar = options.ShowVerticalScrollBar
        Me.DataContext = New Clon(Me)
        ' Neither the accept icon nor the cancel button is shown, since the panel only displays
        ' text.
        Me.AcceptIconVisible = False
        Me.MostrarBtnCancelar = False
    End Sub

    Public Property CopiarCommand As New Comando(Sub() Copiar())

    Private Sub Copiar()
        ' The literal is the message shown together with the copy.
        SystemClipboard.Copy(Me.Texto, Literals.TheTextHasBeenCopiedToClipboard)
    End Sub

    Public Shared Sub Show(text As String, options As PanelTextOptions)
        VentanaBase.MostrarVentana(New PanelTexto(text, options))
    End Sub

    Public Shared Sub Show(ByVal text As String, Optional isReadOnly As Boolean = True)
        Show(text, New PanelTextOptions With {.IsReadOnly = isReadOnly})
    End Sub

    Public Shared Sub Show(ByVal title As String, ByVal text As String)
        Show(text, New PanelTextOptions With {.Title = title, .IsReadOnly = True})
    End Sub

End Class
End Namespace
