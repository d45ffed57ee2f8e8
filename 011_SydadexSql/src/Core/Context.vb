Imports System.IO

''' <summary>
''' One parse of RenreVo: runs RenreVoParser over a text or files, links the nodes to this
''' context and initializes them. It keeps what the nodes of a parse share, such as the load
''' strategies declared so far.
''' </summary>
Friend Class Context

    ''' <summary>
    ''' The load strategies declared in the parsed scripts, by upper-case bracketed name.
    ''' </summary>
    Friend ReadOnly Property DicEstrategias As New Dictionary(Of String, Strategy)(StringComparer.OrdinalIgnoreCase)

    Sub New()
    End Sub

    ''' <summary>
    ''' A context whose strategies come first from the given strategy file.
    ''' </summary>
    Sub New(strategyFile As FileInfo)
        If strategyFile IsNot Nothing Then DoParse(Of IInstruccion)(strategyFile, New Config)
    End Sub

    Friend Function ParseScript(renreVo As String) As IInstruccion
        Return ParseScript(renreVo, New Config)
    End Function

    Friend Function ParseScript(renreVo As String, config As Config) As IInstruccion
        Dim parser As New RenreVoParser(renreVo) With {.Context = Me}
        Return Finish(Of IInstruccion)(parser, config)
    End Function

    Friend Function DoParse(Of T)(file As FileInfo, config As Config) As T
        Return DoParse(Of T)({file}, Nothing, config)
    End Function

    Friend Function DoParse(Of T)(files As IEnumerable(Of FileInfo), replacements As IEnumerable(Of IReplacement), config As Config) As T
        Dim parser As New RenreVoParser(files, replacements) With {.Context = Me}
        Return Finish(Of T)(parser, config)
    End Function

    Private Function Finish(Of T)(parser As RenreVoParser, config As Config) As T
        If config Is Nothing Then config = New Config
        Dim response = parser.DoParse(config)
        ' An empty script is an empty program.
        If response = GoldParser.ParseMessage.Empty Then Return CType(CObj(New Programa()), T)
        If response <> GoldParser.ParseMessage.Accept Then Throw New ParserException(response.ToString)
        Dim result = parser.CurrentReduction.Tag
        If TypeOf result Is ScriptNode Then Initialize(CType(result, ScriptNode))
        Return CType(result, T)
    End Function

    ''' <summary>
    ''' Links the tree to this context and lets every node prepare itself, parents first.
    ''' </summary>
    Friend Sub Initialize(root As ScriptNode)
        root.Context = Me
        root.Inicializar()
        For Each node In root.DescendientesTipo(Of ScriptNode)
            node.Inicializar()
        Next
    End Sub

End Class
