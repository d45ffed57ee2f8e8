' Extension methods on Parameter sequences that clone them, merge them by keys matched with
' EsEquivalente, and render them as a WITH header placed before query text. Rendering builds on
' each parameter's RenreVo.
Imports System.Text
Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports Microsoft.VisualBasic.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeParameter

    <Extension()>
    Public Function Clone(ByVal source As IEnumerable(Of Parameter)) As IEnumerable(Of Parameter)
        ' ToList makes the clones once, instead of again on every enumeration.
        Return source.Select(Function(param) param.Clone).ToList
    End Function


    <Extension()> Public Sub CopyValuesFrom(ByVal target As IEnumerable(Of Parameter), ByVal source As IEnumerable(Of Parameter))
        For Each tParam In target
            ' A target parameter with no equivalent source key gets CopyValue(Nothing).
            tParam.CopyValue(source.FirstOrDefault(Function(p) tParam.Key.EsEquivalente(p.Key)))
        Next
    End Sub

    <Extension()>
    Public Function ConcatOnlyNews(ByVal target As IEnumerable(Of Parameter), ByVal source As IEnumerable(Of Parameter)) As IEnumerable(Of Parameter)
        ' Source parameters are always cloned. Target parameters are kept as they are, and an
        ' empty source returns the very same target.
        If target.IsNullOrEmpty Then
            Return source.Select(Function(param) param.Clone).ToList
        ElseIf source.IsNullOrEmpty Then
            Return target
        Else
            For Each sParam In source
                ' The check runs against the growing target, so equivalent keys repeated in the
                ' source are added only once.
                If target.FirstOrDefault(Function(p) p.Key.EsEquivalente(sParam.Key)) Is Nothing Then
                    target = target.Concat({sParam.Clone})
                End If
            Next
            Return target.ToList
        End If
    End Function

    <Extension()>
    Public Function RenreVo(ByVal param As Parameter) As String
        ' A Nothing value renders as NULL instead of calling RenreVo on it.
        Return String.Format("{0} = {1}", param.Key, If(param.Value Is Nothing, "NULL", param.Value.RenreVo))
    End Function


    <Extension()>
    Public Function ToQueryHeader(ByVal paramList As IEnumerable(Of Parameter)) As String
        If paramList.IsNullOrEmpty Then Return String.Empty
        Return "WITH " & String.Join(", ", paramList.Select(Function(param) param.RenreVo)).Entreparentesis
    End Function

    <Extension()>
    Public Function AttachHeaderTo(ByVal paramList As IEnumerable(Of Parameter), ByVal renreVo As String) As String

        ' Or evaluates both sides. Text is returned unchanged when it is Nothing or when there are
        ' no parameters.
        If renreVo Is Nothing Or paramList.IsNullOrEmpty Then Return renreVo

        Dim sb As New StringBuilder
        sb.AppendLine(paramList.ToQueryHeader)
        sb.Append(renreVo)

        Return sb.ToString

    End Function

End Module
