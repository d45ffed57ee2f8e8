''' <summary>
''' Type literal. Code renders OBJECT_TYPE followed by the code of the name, and Value looks the
''' name up in each loaded assembly and returns the first matching Type, or Nothing.
''' </summary>
Friend Class TypeLiteralValue
    Inherits br
    Private ReadOnly Name As StringValue

    Public Sub New(name As StringValue)
        Me.Name = name
    End Sub

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Return "OBJECT_TYPE " + Name.Code(config).SQL
    End Function

    Private Function LoadedAndReferencedAssemblies() As List(Of Reflection.Assembly)
        Dim refList = CurrentDomain.LoadedAssemblies.ToList
        refList.AddRange(From ass In refList _
            From referenced In ass.GetReferencedAssemblies _
            )
        Return refList
    End Function

    Public Overrides Function Value() As Object
        Dim search = From ass In CurrentDomain.LoadedAssemblies _
            Select ass, tipo = ass.GetType(Name.Cadena, False) _
            Where Not tipo Is Nothing _
            Select tipo

        Return search.FirstOrDefault

    End Function

    Public Overrides Function ToString() As String
        Return SQL()
    End Function
End Class
