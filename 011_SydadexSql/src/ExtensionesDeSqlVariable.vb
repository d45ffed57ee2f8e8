''' <summary>
''' Tells array-typed variables apart by data type; for example, "integer array" upper-cases to
''' "INTEGER ARRAY", which matches.
''' </summary>
Public Module ExtensionesDeSqlVariable

    <Runtime.CompilerServices.Extension>
    Public Function IsArray(ByVal sqlVariable As ISqlVariable) As Boolean
        Return sqlVariable.DataType IsNot Nothing AndAlso sqlVariable.DataType.ToUpper.EndsWith(" ARRAY")
    End Function

End Module
