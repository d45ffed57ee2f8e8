''' <summary>
''' Maps TypeScript to the ts extension and every other language to vb.
''' </summary>
Public Module ExtensionesDeGeneratorLanguages
    <Runtime.CompilerServices.Extension>
    Public Function ToFileExtension(lang As GeneratorLanguages) As FileExtensions
        Return If(lang = GeneratorLanguages.TypeScript, FileExtensions.ts, FileExtensions.vb)
    End Function
End Module
