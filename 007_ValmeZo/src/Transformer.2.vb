Imports Sydadex.Sql
Imports System.Xml.Linq
Imports System.Text
Imports System.ComponentModel

''' <summary>
''' Un componente utilizado por <see cref="Markdown2HtmlConverter"/>.
''' <seealso cref="MarkdownToDocusaurusConverter"/>
''' </summary>
Public MustInherit Class XmlTransformer
    Inherits Transformer

    ''' <summary>
    ''' Rebuilds the text line by line only if some line is a markdown component whose tag name
    ''' matches a method of this transformer described with that name. The method is called with the
    ''' element and the engine, so it must take (XElement, EngineContext) and return a String.
    ''' </summary>
    Public Overrides Function Transform(content As String, engine As EngineContext) As String
        If content.HasMarkdownComponents Then
            Dim sb As New StringBuilder
            Dim transformed As Boolean
            For Each line In content.Lines()
                Dim el = line.TryToMarkdownComponent()
                If el IsNot Nothing Then
                    Dim method = Me.GetType.GetMethodsWithDescription(el.LocalName())
                    If method IsNot Nothing Then
                        transformed = True
                        line = method.Invoke(Me, {el, engine})
                        ' Line breaks before and after the generated block keep it apart from the
                        ' surrounding markdown lines.
                        line = vbCrLf & line.AddCrLf()
                    End If
                End If
                sb.AppendLine(line)
            Next
            ' When nothing matched, the original string is returned as is, so AppendLine's line
            ' endings and trailing newline are never added to untouched content.
            If transformed Then Return sb.ToString
        End If
        Return content
    End Function

End Class

''' <summary>
''' Corresponde al xml-tranform index.
''' Proporciona métodos para obtener la página o la carpeta 
''' al que apunta el atributo src de un componente markdown, 
''' así como para generar representaciones XML de los elementos
''' hijos del directorio de la página actual.
''' </summary>
''' <remarks>
''' Creado específicamente para el componente index,
''' pero podría moverse, si tuviera sentido, a una clase
''' para cada componente en lugar de una para cada formato xml-transform.
''' </remarks>
Public Class IndexXmlTransform
    Inherits XmlTransformer

    Private ReadOnly Mono As MonodirectorySiteDirectory
    Private ReadOnly Path As String
    ''' <param name="path">La ruta de la página a transformar.
    ''' Si un componente no tiene atributo src, intentará buscar
    ''' la página padre de esta ruta</param>
    Sub New(mono As MonodirectorySiteDirectory, path As String)
        Me.Mono = mono
        Me.Path = path
    End Sub

    ''' <summary>
    ''' The component name "index" is routed to this method by this description.
    ''' </summary>
    <NonTranslatableDescription("index")>
    Public Function Index(element As XElement, engine As EngineContext) As String
        Dim parent = Me.GetParent(element)
        ' With no parent directory the list is empty, and an empty DocCardList is still emitted.
        Dim items = (parent?.Items).EmptyIfNull.Select(Function(p) New DocusaurusSidebarCard(p)).ToList(Of DocusaurusSidebarItem)

        Dim sb As New StringBuilder
        sb.AppendLine("<DocCardList items={".NoTranslate)
        sb.AppendLine(items.JsonSerialize.Tab4TalCual)
        sb.Append("} />")
        Return sb.ToString
    End Function

    <NonTranslatableDescription("ul-index")>
    Public Function UlIndex(element As XElement, engine As EngineContext) As String
        Dim parent = Me.GetParent(element)
        Dim sb As New StringBuilder
        ' Each child becomes a markdown bullet with a bold label linking to its UrlPath.
        For Each Page In (parent?.Items).EmptyIfNull
            sb.AppendLine($"- [**{Page.SidebarLabel}**]({Page.UrlPath})")
        Next
        Return sb.ToString
    End Function
    Function GetPage(Optional src As String = Nothing) As MonodirectorySitePage
        ' Without src, the page given at construction is used.
        src = src.IfIsNull(Me.Path)
        Return Me.Mono.AllPages.FirstOrDefault(Function(p) p.Is(src))
    End Function
    Private Function GetParent(element As XElement) As MonodirectorySiteDirectory
        Dim src = element?.GetAttribute("src")
        Return Me.GetParent(src)
    End Function
    Function GetParent(src As String) As MonodirectorySiteDirectory
        Dim page = Me.GetPage(src)
        ' If src names a directory, that directory's children are listed. Otherwise the page's
        ' parent's children are listed. Returns Nothing when no page matches.
        Return If(TypeOf page Is MonodirectorySiteDirectory, page, page?.Parent)
    End Function

End Class
