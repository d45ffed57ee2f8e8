Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports ValmeZo.Language

''' <summary>
''' The documentation commands of a documentable item (dashboard, report, sheet, business item):
''' show it (enabled while it is documented) and edit its markdown text.
''' </summary>
Public Module ExtensionesDeDocumentable

    <Extension>
    Public Function CreateOpenDocumentationCommand(doc As IDocumentable) As Comando
        Return New Comando(Literals.ShowDocumentation, Sub() doc.OpenDocumentation(), Function() doc.IsDocumented)
    End Function

    ''' <summary>Edits the text; the open command is refreshed afterwards, as the item may be documented now.</summary>
    <Extension>
    Public Function CreateEditDocumentationCommand(doc As IDocumentable, openCommand As Comando, canEdit As Func(Of Object, Boolean)) As Comando
        Return New Comando(Literals.EditDocumentation,
                           Sub()
                               doc.EditDocumentation()
                               openCommand?.RaiseCanExecuteChanged()
                           End Sub,
                           If(canEdit, Function(o) True))
    End Function

    <Extension>
    Public Function CreateEditDocumentationCommand(doc As IDocumentable, openCommand As Comando, canEdit As Func(Of Boolean)) As Comando
        Return doc.CreateEditDocumentationCommand(openCommand, If(canEdit Is Nothing, Nothing, New Func(Of Object, Boolean)(Function(o) canEdit())))
    End Function

    <Extension>
    Public Function DocumentationCommands(doc As IDocumentable, Optional canEdit As Func(Of Boolean) = Nothing) As IEnumerable(Of Comando)
        Dim open = doc.CreateOpenDocumentationCommand()
        Return {open, doc.CreateEditDocumentationCommand(open, canEdit)}
    End Function

    ''' <summary>Shows the documentation text in an editable panel and writes it back when accepted.</summary>
    <Extension>
    Public Sub EditDocumentation(doc As IDocumentable)
        Dim p As New Paneles.PanelTexto(doc.ReadDocumentation(), New PanelTextOptions With {.Title = Literals.EditDocumentation, .IsReadOnly = False, .UseTextWrap = True})
        p.MostrarBtnCancelar = True
        If VentanaBase.MostrarVentana(p) Then
            doc.WriteDocumentation(p.Texto)
        End If
    End Sub

End Module
