''' <summary>
''' Lists the languages a generator can target, with explicit numeric values.
''' </summary>
Public Enum GeneratorLanguages
    VisualBasic = 0
    TypeScript = 1
End Enum
