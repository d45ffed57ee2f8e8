Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeCodigoForValmeZo

    ''' <summary>
    ''' The top-level instructions of the RenreVo text, in text order (as ToInstructions of its code); those that keep
    ''' their source (IWithSourceLocation) get the given location.
    ''' </summary>
    <Extension> Public Function ToInstructions(renreVo As String, Optional location As ISharedLocation = Nothing) As IEnumerable(Of IInstruccion)
        If renreVo Is Nothing Then Return New IInstruccion() {}
        Dim parsed = renreVo.ParseScript
        Dim items = If(TypeOf parsed Is Programa, parsed.Items, {parsed}).ToList
        If location IsNot Nothing Then
            For Each item In items.OfType(Of IWithSourceLocation)
                item.SourceFileLocation = location
            Next
        End If
        Return items
    End Function

End Module
