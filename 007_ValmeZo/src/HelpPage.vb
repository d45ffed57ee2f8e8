' Describes one help topic by type and name. GithubDocumentationPage finds the matching entry in
' Help.AllGithubDocumentationPages, and GithubUrl, HasGithubDocumentation and HTML build on that
' match. Nothing is cached, so each property read repeats the search.
Imports Sydadex.Sql

Public Class HelpPage
    Public Property HelpType As HelpType
    Public Property Name As String

    Public Sub New(itemType As HelpType, name As String)
        Me.HelpType = itemType
        Me.Name = name
    End Sub

#Region "Documentación disponible en Github"
    Public ReadOnly Property GithubDocumentationPage As GithubDocumentationPage
        Get
            ' After Supress("$"), spaces become hyphens and the result is lowercased, so "Foo Bar"
            ' gives "foo-bar".
            Dim pageName = Name.Supress("$").Replace(" ", "-").ToLower
            ' Returns Nothing when no page matches and throws if more than one does.
            Return Help.AllGithubDocumentationPages.Where(Function(p) p.Name.EsEquivalente(pageName)).SingleOrDefault
        End Get
    End Property

    Public ReadOnly Property HasGithubDocumentation As Boolean
        Get
            Return GithubDocumentationPage IsNot Nothing
        End Get
    End Property
#End Region

    Public ReadOnly Property HasManualHelp As Boolean
        Get
            Return HelpUrl IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property GithubUrl As Uri
        Get
            Dim result As Uri
            If GithubDocumentationPage IsNot Nothing Then
                result = GithubDocumentationPage.Location.NotCustomUri
            Else
                ' With no matching page, the URL is the documentation root plus the type folder
                ' plus the lowercased name with ".md", for example functions/abs.md for a
                ' CronoFunction named Abs. Spaces are not replaced on this path.
                result = Uris.RenreVoGithubDocumentation.ToFileLocation.NotCustomUri.CombineUrl(DirectoryName).CombineUrl($"{Name.ToLower}.md")
            End If
            Return result
        End Get
    End Property

    Public ReadOnly Property HelpUrl As Uri
        Get
            Return Help.GetHelpUri(Name)
        End Get
    End Property

    Public ReadOnly Property MicrosoftHelpUrl As Uri
        Get
            Return Help.GetMicrosoftHelpUri(Name)
        End Get
    End Property

    Private ReadOnly Property DirectoryName As String
        Get
            ' Any type other than these three falls into "others".
            If Me.HelpType = Common.HelpType.CronoFunction Then
                Return "functions"
            ElseIf Me.HelpType = Common.HelpType.CronoView Then
                Return "views"
            ElseIf Me.HelpType = Common.HelpType.Action Then
                Return "actions"
            Else
                Return "others"
            End If
        End Get
    End Property

    Public ReadOnly Property [HTML] As Xml.Linq.XDocument
        Get
            Dim h As String = Nothing
            Dim GithubHelp = GithubDocumentationPage
            If GithubHelp IsNot Nothing Then h = GithubHelp.Markdown
            ' Returns Nothing when no page matches or its Markdown is Nothing.
            If h IsNot Nothing Then Return h.RemoveYamlHeader.NiceMarkdownTransform 'Mostrar documentación ubicada en Github
            Return Nothing
        End Get
    End Property
End Class
