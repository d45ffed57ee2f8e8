Public Class DocusaurusCodeBlockTransformer

    Inherits CodeBlockTransformer

    ''' <summary>
    ''' Crea RenreVo para el sitio de Docusaurus
    ''' </summary>
    ''' <param name="code">Código SQL</param>
    ''' <returns>Etiqueta XML</returns>
    <NonTranslatableDescription("renrevo-with-button")>
    Public Function RenreVoWithButton(code As MarkdownCode, engine As EngineContext) As String
        ' Genero la pareja de datos
        Dim resultado = New RenreVoWithButtonDisplay(code)
        ' Devuelvo la coalición de ambos elementos
        Result.Files.AddRange(resultado.Files)
        Return resultado.Body.ToXml()
    End Function

End Class

Public Class DemoXmlTransform

    Inherits XmlTransformer

    ''' <summary>
    ''' Devuelve un saludo de demostración
    ''' </summary>
    ''' <param name="element">Elemento XML</param>
    ''' <returns>Texto Markdown</returns>
    <NonTranslatableDescription("hola")>
    Public Function Hola(element As XElement, engine As EngineContext) As String
        ' Fixed demo output. The element and engine are not used.
        Return "Hola **MUNDO**"
    End Function

End Class
