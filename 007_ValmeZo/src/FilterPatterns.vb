''' <summary>
''' Lista de patrones separados por punto y coma, con soporte de comodines
''' (* cualquier cosa, ? un caracter) para filtrar instancias /
''' ficheros / URIs / nombres / etc. Vacía = no se aplica el filtro.
''' Los patrones que empiezan con ! EXCLUYEN: solo con ellos, el resto
''' pasa. Ej.: "*.json; modelos.xlsx" (inclusión) / "!~*; !xxx*" (exclusión).
''' </summary>
Public NotInheritable Class FilterPatterns
    Private ReadOnly _patterns As List(Of String)
    Private ReadOnly _applied As List(Of String)

    Public Sub New(patternText As String)
        Me.Text = patternText
        ' Both ";" and "," separate patterns. Blank entries are dropped, and a null text gives no
        ' patterns.
        _patterns = (If(patternText, "").Split(";"c, ","c)).Select(Function(p) p.Trim).Where(Function(p) p.Length > 0).ToList
        Dim onlyExcludes = _patterns.Count > 0 AndAlso _patterns.All(Function(p) p.StartsWith("!"))
        ' When every pattern is an exclusion, "*" is put first so everything not excluded matches.
        ' For example, "!~*" applies as "*", "!~*". Mixing in any include means only includes
        ' pass.
        _applied = If(onlyExcludes, _patterns.Prepend("*").ToList, _patterns)
    End Sub

    Public Shared Function OptionDescription(what As String, example As String) As String
        ' The doubled braces produce a literal "{app}" in the text.
        Return $"{what}: patrones separados por "";"", con * y ? y ""!"" para excluir ({example}). Reglas: {{app}} reference filters.".NoTranslate()
    End Function

    Public ReadOnly Property Text As String
    Public ReadOnly Property Patterns As IReadOnlyList(Of String)
        Get
            Return _patterns
        End Get
    End Property
    Public ReadOnly Property IsEmpty As Boolean
        Get
            ' Reflects the patterns as written, not the added "*".
            Return _patterns.Count = 0
        End Get
    End Property
    Public Function Matches(value As String) As Boolean
        Return value.MatchWildCards(_applied)
    End Function
End Class
