Public Class MarkdownOptions

    Public Property Scripts As New List(Of Uri)
    Public Property CodeScripts As New List(Of String)
    Public Property Stylesheets As New List(Of Uri)
    Public Property LoadCode As New List(Of String)
    Public Property PageVariables As IEnumerable(Of String)

    Private AddedDevExpressReferences As Boolean = False
    ''' <summary>
    ''' The flag stops repeated calls from adding the same references twice.
    ''' </summary>
    Public Sub AddDevExpressReferences()
        If AddedDevExpressReferences Then Return
        ' The stylesheet and the script share this version so they stay in step.
        Dim version = "22.2.3"
        Stylesheets.Add($"https://cdn3.devexpress.com/jslib/{version}/css/dx.light.css".ToUri)
        ' jQuery is listed before the DevExpress bundle, so it loads first.
        Scripts.Add("https://ajax.googleapis.com/ajax/libs/jquery/3.5.1/jquery.min.js".ToUri)
        Scripts.Add($"https://cdn3.devexpress.com/jslib/{version}/js/dx.all.js".ToUri)
        ' Sets the widget locale from the browser's language.
        CodeScripts.Add("DevExpress.localization.locale(navigator.language);")
        AddedDevExpressReferences = True
    End Sub

    Public Property DisplayCreatedCount As Integer = 0

    ''' <summary>
    ''' Output for an e-mail: panels are written as HTML tables instead of markdown.
    ''' </summary>
    Public Property IsMail As Boolean
    ''' <summary>
    ''' The section being rendered, for the templates that read it.
    ''' </summary>
    Public Property CurrentSection As MarkdownSection
    ''' <summary>
    ''' The code templates by the first word of their ::: or ``` block.
    ''' </summary>
    Public Property CodeTemplates As New Dictionary(Of String, IMarkdownTemplate)(StringComparer.OrdinalIgnoreCase)
End Class
