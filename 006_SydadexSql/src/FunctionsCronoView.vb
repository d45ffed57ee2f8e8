''' <summary>
''' Tabla de funciones del lenguaje.
''' </summary>
<Name("Crono$functions")>
Public Class FunctionsCronoView
    Inherits DataTableCronoView
    Implements StableCronoView, MetadataCronoView

    ''' <summary>
    ''' Builds one row per visible language function, holding its category, lower-cased name and
    ''' joined synonyms.
    ''' </summary>
    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim dt As New DataTable
        dt.AddColumn(Of String)("function_category")
        dt.AddColumn(Of String)("function_name")
        dt.AddColumn(Of String)("synonyms")

        ' Keeps functions that are not HiddenFeature, not marked Obsolete and that have a
        ' description, sorted by category text and then description.
        Dim functionsNames As IEnumerable(Of Type) = Language.AllFunctionNameTypes.
            Where(Function(fn) Not fn.Implements(Of HiddenFeature) And Not fn.HasAttribute(Of ObsoleteAttribute) And fn.GetDescription IsNot Nothing).
            Select(Function(fn) fn).
            OrderBy(Function(fn) Language.GetFunctionCategory(fn.GetDescription).ToString).
            ThenBy(Function(fn) fn.GetDescription)

        For Each fnName In functionsNames
            Dim nombre = fnName.GetDescription.ToLower
            ' Synonyms become "a | b" in lower case; without a SynonymsAttribute the
            ' null-conditional leaves the cell null.
            Dim synonims = fnName.GetAttribute(Of SynonymsAttribute)?.Synonyms.Join(" | ").ToLower
            Dim category As String = Language.GetFunctionCategory(nombre).ToString
            dt.Rows.Add(category, nombre, synonims)
        Next

        Return dt
    End Function


End Class
