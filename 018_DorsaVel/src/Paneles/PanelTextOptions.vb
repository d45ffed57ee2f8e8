' Holds the settings a text panel is built from, with defaults of the product title, both scroll
' bars shown and an empty size. A caller can append commands, such as a save command that asks for
' a file and writes the text that was passed in to it.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel.Paneles.PanelTexto

Namespace Paneles
Public Class PanelTextOptions

    Public Property Title As String = EntryAssembly.AssemblyProduct
    Public Property IsReadOnly As Boolean
    Public Property IsEnabled As Boolean
    Public Property UseTextWrap As Boolean
    Public Property ShowHorizontalScrollBar As Boolean = True
    Public Property ShowVerticalScrollBar As Boolean = True
    ''' <summary>
    ''' Size.Empty means the panel keeps its own start size, because PanelTexto copies this only
    ''' when it is not empty.
    ''' </summary>
    Public Property Size As Size = Size.Empty
    Public Property AdditionalCommands As IEnumerable(Of CommandInfo)

    Public Sub AddSaveCommand(text As String, ext As FileExtensions)
        Dim cmd As New Comando(Sub()
                                   Dim fi As IO.FileInfo = SaveFileDialog.SelectFile(ext)
                                   ' When the dialog gives Nothing, no file is written.
                                   If fi IsNot Nothing Then
                                       fi.WriteText(text)
                                   End If
                               End Sub)
        ' EmptyIfNull lets the first call start from Nothing, and each call appends one more
        ' command instead of replacing earlier ones.
        Me.AdditionalCommands = Me.AdditionalCommands.EmptyIfNull.ConcatOne(New CommandInfo(cmd) With {.Icon32 = Recursos.BitmapImage("/Resources/img/32x32/disk_blue.png")})
    End Sub

End Class

End Namespace
