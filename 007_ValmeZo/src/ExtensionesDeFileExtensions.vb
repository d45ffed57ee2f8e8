' Extension methods that read the ExtensionDescriptionAttribute attached to a FileExtensions
' value. They turn its extension list into bare extensions, patterns and file-dialog filter
' strings. Most members go through the private ExtensionDescription lookup. The membership checks
' compare values through their bare extensions.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeFileExtensions

    <Extension>
    Public Function Extensions(ByVal obj As FileExtensions) As IEnumerable(Of String)
        Dim extDesc = ExtensionDescription(obj)
        If extDesc IsNot Nothing Then
            ' Substring(1) drops the first character of each stored entry to give the bare
            ' extension.
            Return extDesc.Extensiones.Select(Function(ext) ext.Substring(1)).ToList
        End If
        Return New String() {}
    End Function

    <Extension>
    Public Function DefaultExtension(ByVal obj As FileExtensions) As String
        ' Returns Nothing when the value has no attribute or no extensions.
        Return obj.Extensions.FirstOrDefault
    End Function

    <Extension>
    Private Function ExtensionDescription(ByVal obj As FileExtensions) As ExtensionDescriptionAttribute
        Return obj.GetEnumAttributeOnce(Of ExtensionDescriptionAttribute)
    End Function

    <Extension>
    Public Function Pattern(ByVal obj As FileExtensions) As String
        Return obj.ExtensionDescription.Pattern
    End Function

    <Extension>
    Public Function Patterns(ByVal obj As FileExtensions) As IEnumerable(Of String)
        Return obj.ExtensionDescription.Extensiones
    End Function

    <Extension>
    Public Function ToFilter(obj As FileExtensions) As String
        Return obj _
            .ExtensionDescription _
            .ToFilter
    End Function

    <Extension>
    Public Function ToFilter(ByVal extensiones As IEnumerable(Of FileExtensions)) As String
        Dim commonFilter As String = String.Empty
        ' A combined "compatible files" entry is built only for more than one value. For example,
        ' two values listing one entry each give a filter joining both with ";", placed before the
        ' per-value filters.
        If extensiones.Count > 1 Then
            Dim allExtensions = extensiones _
                .SelectMany(Function(extDesc) extDesc.ExtensionDescription.Extensiones) _
                .Distinct _
                .ToList

            Dim extensionesCompatible = String.Join(" ,", allExtensions)
            Dim filter = String.Join(";", allExtensions)
            commonFilter = $"{Language.Literals.CompatibleFiles} ({extensionesCompatible})|{filter}|"
        End If
        Return commonFilter & String.Join("|", extensiones.Select(Function(s) s.ToFilter))
    End Function

    <Extension>
    Public Function IsImage(ext As FileExtensions) As Boolean
        Return ExtensionesDeFileInfo.ImageFileExtensions.Contains(ext)
    End Function

    <Extension>
    Public Function IsSiteAsset(ext As FileExtensions) As Boolean
        Return ext.IsImage
    End Function

    <Extension>
    Public Function [Is](ext As FileExtensions, [extension] As FileExtensions) As Boolean
        ' Only the first extension of ext is checked, against every extension of the argument.
        Return [extension].Extensions.Any(Function(e) e.EsEquivalente(ext.DefaultExtension))
    End Function

    <Extension>
    Public Function IsIn(ext As FileExtensions, ParamArray extensions() As FileExtensions) As Boolean
        ' A HashSet makes each Intersect test cheap.
        Dim target = ext.Extensions.ToHashSet

        ' Yields True when any argument shares a bare extension with ext; FirstOrDefault gives
        ' False when none do.
        Return extensions _
            .EmptyIfNull _
            .Where(Function([extension]) target.Intersect([extension].Extensions).Any) _
            .Select(Function([extension]) True) _
            .FirstOrDefault
    End Function

End Module
