' Exposes the resources embedded in the executing assembly as raw text, XML documents, line lists,
' deserialized objects or parsed description documents. Every property reads its resource again on
' each access; nothing is cached here. MarkdownTemplateHtml and ErrorHomeHtml each start from such
' a read and then edit the document. The first adds head elements to the Markdown template. The
' second retitles the OpenAPI home page for use as an error page.
Imports System.Reflection
Imports Sydadex.Sql

<DefaultNamespace>
Public MustInherit Class CommonResources
    Implements IStatic

    ''' <summary>
    ''' Parses the embedded template text into an XDocument on every call; MarkdownTemplateHtml
    ''' builds on this.
    ''' </summary>
    Public Shared ReadOnly Property DefaultMarkdownTemplateHtml As Xml.Linq.XDocument
        Get
            Return Assembly.GetStringResource("DefaultMarkdownTemplate.html").ToXDocument()
        End Get
    End Property

    Public Shared Function MarkdownTemplateHtml(opt As MarkdownOptions) As Xml.Linq.XDocument

        Dim doc = DefaultMarkdownTemplateHtml
        ' Single requires the template to contain exactly one head element and throws otherwise.
        Dim headElement = doc.Root.DescendantsNamed("head").Single

        ' With no options the template is returned as read.
        If opt IsNot Nothing Then

            ' Head additions go in this order: stylesheets, then script references, then inline
            ' code as script elements, so inline code comes after the referenced scripts.
            For Each item In opt.Stylesheets

                headElement.AddStylesheet(item)

            Next

            For Each item In opt.Scripts

                headElement.AddScript(item)

            Next

            For Each item In opt.CodeScripts

                headElement.AddElement("script", item)

            Next

        End If

        Return doc

    End Function

    ''' <summary>
    ''' Descriptions of the virtual views and their columns: one "## schema.view" section each,
    ''' "- column: text" items (read by crono$crono_views and crono$crono_view_columns).
    ''' </summary>
    Public Shared ReadOnly Property CronoViewsDocs As DescriptionDocument
        Get
            Return DescriptionDocument.Parse(Assembly.GetStringResource("CronoViews.md"))
        End Get
    End Property

    Public Shared ReadOnly Property GitIgnore As String
        Get

            Return Assembly.GetStringResource("gitignore.txt")

        End Get
    End Property


    Public Shared ReadOnly Property EULA As String
        Get

            Return Assembly.GetStringResource("EULA.txt")

        End Get
    End Property

    Public Shared ReadOnly Property LemarioCA As String
        Get

            Return Assembly.GetStringResource("LemarioCA.txt")

        End Get
    End Property

    Public Shared ReadOnly Property LemarioES As String
        Get

            Return Assembly.GetStringResource("LemarioES.txt")

        End Get
    End Property

    ''' <summary>
    ''' Parser scheme properties return the XML definition as plain text; parsing it is left to the
    ''' caller.
    ''' </summary>
    Public Shared ReadOnly Property RenreVoXmlParserScheme As String
        Get

            Return Assembly.GetStringResource("RenreVo.xml")

        End Get
    End Property

    Public Shared ReadOnly Property CssXmlParserScheme As String
        Get

            Return Assembly.GetStringResource("css.xml")

        End Get
    End Property

    Public Shared ReadOnly Property HtmlXmlParserScheme As String
        Get

            Return Assembly.GetStringResource("HtmlScripts.xml")

        End Get
    End Property

    Public Shared ReadOnly Property JavaScriptXmlParserScheme As String
        Get

            Return Assembly.GetStringResource("JavaScript.xml")

        End Get
    End Property


    Public Shared ReadOnly Property MarkdownXmlParserScheme As String
        Get

            Return Assembly.GetStringResource("MarkdownRich.xml")

        End Get
    End Property

    ''' <summary>
    ''' Response pages come back as XDocuments through GetXmlResource rather than as text.
    ''' </summary>
    Public Shared ReadOnly Property Response404 As Xml.Linq.XDocument
        Get

            Return Assembly.GetXmlResource("Response404.html")

        End Get
    End Property

    Public Shared ReadOnly Property Response500 As Xml.Linq.XDocument
        Get

            Return Assembly.GetXmlResource("Response500.html")

        End Get
    End Property

    Public Shared ReadOnly Property ResponseLogout As Xml.Linq.XDocument
        Get

            Return Assembly.GetXmlResource("ResponseLogout.html")

        End Get
    End Property

    Public Shared ReadOnly Property AuthRedirectPage As Xml.Linq.XDocument
        Get

            Return Assembly.GetXmlResource("AuthRedirectPage.html")

        End Get
    End Property

    ''' <summary>
    ''' Shared field initializers run before any shared member is used, so this is set even though
    ''' it is declared after the properties that read it. The name hides the Reflection type, which
    ''' is why the right side is fully qualified.
    ''' </summary>
    Private Shared ReadOnly Assembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly

    Public Shared ReadOnly Property UpdateInfo As UpdateInfo
        Get

            ' The UPDATES resource text is converted into an UpdateInfo object by
            ' SydadexDeserialize.
            Return Assembly.GetStringResource("UPDATES").SydadexDeserialize(Of UpdateInfo)

        End Get
    End Property

    Public Shared ReadOnly Property TSqlFunctions As IEnumerable(Of String)
        Get

            ' Splits the resource text with Lines, giving one entry per line.
            Return Assembly.GetStringResource("T-SQL-Functions.txt").Lines()

        End Get
    End Property

    Public Shared ReadOnly Property HelpSitemap As IEnumerable(Of String)
        Get

            Return Assembly.GetStringResource("HelpSitemap.txt").Lines()

        End Get
    End Property

    Public Shared ReadOnly Property GetCommentsQuery As String
        Get

            Return Assembly.GetStringResource("GetComments.graphql")

        End Get
    End Property

    Public Shared ReadOnly Property OpenApiIndexHtml As Xml.Linq.XDocument
        Get

            Return Assembly.GetXmlResource("oauth2-index.html")

        End Get
    End Property

    Public Shared ReadOnly Property OpenApiCallbackHtml As Xml.Linq.XDocument
        Get

            Return Assembly.GetXmlResource("oauth2-callback.html")

        End Get
    End Property

    Public Shared ReadOnly Property OpenApiHomeHtml As Xml.Linq.XDocument
        Get

            Return Assembly.GetXmlResource("oauth2-home.html")

        End Get
    End Property

    Public Shared ReadOnly Property NotFoundHomeHtml As Xml.Linq.XDocument
        Get

            ' Reuses the OAuth home page as an error page titled "404 Not Found".
            Return ErrorHomeHtml("404 Not Found")

        End Get
    End Property

    Public Shared Function ErrorHomeHtml(title As String) As Xml.Linq.XDocument

        Dim doc = OpenApiHomeHtml

        ' The title, e.g. "404 Not Found", goes into the page title as given and into the bordered
        ' span upper-cased as "404 NOT FOUND".
        doc.Title.Value = title

        ' Single throws unless the page holds exactly one span with class "border"; the
        ' null-conditional lets spans without a class attribute be compared without failing.
        doc.Descendants("span").Single(Function(element) element.Attribute("class")?.Value = "border").Value = title.ToUpper

        ' Removes the one help-link anchor; like the span lookup, this throws if the page has none
        ' or more than one.
        doc.Descendants("a").Single(Function(element) element.Attribute("class")?.Value = "help-link").Remove()

        Return doc

    End Function

    ''' <summary>
    ''' Returns the raw CSV text; splitting it into rows and fields is left to the caller.
    ''' </summary>
    Public Shared ReadOnly Property Months As String
        Get

            Return Assembly.GetStringResource("Months.csv")

        End Get
    End Property

    Public Shared ReadOnly Property WindowsTimeZones As String
        Get

            Return Assembly.GetStringResource("WindowsTimeZones.csv")

        End Get
    End Property

    Public Shared ReadOnly Property SpanishProvinces As String
        Get

            Return Assembly.GetStringResource("SpanishProvinces.csv")

        End Get
    End Property

    Public Shared ReadOnly Property SpanishRegions As String
        Get

            Return Assembly.GetStringResource("SpanishRegions.csv")

        End Get
    End Property

    Public Shared ReadOnly Property Countries As String
        Get

            Return Assembly.GetStringResource("Countries.csv")

        End Get
    End Property

    Public Shared ReadOnly Property SpanishCities As String
        Get

            Return Assembly.GetStringResource("SpanishCities.csv")

        End Get
    End Property


    Public Shared ReadOnly Property UnicodeCharsCSV As String
        Get

            Return Assembly.GetStringResource("UnicodeChars.csv")

        End Get
    End Property

    Public Shared ReadOnly Property EmojisCSV As String
        Get

            Return Assembly.GetStringResource("Emojis.csv")

        End Get
    End Property

    ''' <summary>
    ''' Parsed from Markdown on every access, so repeated reads repeat the parse.
    ''' </summary>
    Public Shared ReadOnly Property ConnectionTypePropertiesDocs As DescriptionDocument
        Get

            Return DescriptionDocument.Parse(Assembly.GetStringResource("connection_type_properties_es.md"))

        End Get
    End Property

    Public Shared ReadOnly Property ActionPropertiesDocs As DescriptionDocument
        Get

            Return DescriptionDocument.Parse(Assembly.GetStringResource("action_properties_es.md"))

        End Get
    End Property

    Public Shared ReadOnly Property FunctionsDocs As DescriptionDocument
        Get

            Return DescriptionDocument.Parse(Assembly.GetStringResource("functions_es.md"))

        End Get
    End Property

    Public Shared ReadOnly Property CredentialTypePropertiesDocs As DescriptionDocument
        Get

            Return DescriptionDocument.Parse(Assembly.GetStringResource("credential_type_properties_es.md"))

        End Get
    End Property

    Public Shared ReadOnly Property FileStoreTypePropertiesDocs As DescriptionDocument
        Get

            Return DescriptionDocument.Parse(Assembly.GetStringResource("file_store_type_properties_es.md"))

        End Get
    End Property

    Public Shared ReadOnly Property SydadexViewsDocs As DescriptionDocument
        Get

            Return DescriptionDocument.Parse(Assembly.GetStringResource("sydadex_views_es.md"))

        End Get
    End Property

    ''' <summary>
    ''' Only derived classes can call this constructor; every member of the class is shared.
    ''' </summary>
    Protected Sub New()

    End Sub


End Class
