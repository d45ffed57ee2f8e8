Partial Class Language

    ''' <summary>
    ''' Every function of the language: the concrete FunctionName classes.
    ''' </summary>
    Public Shared ReadOnly Property AllFunctionNameTypes As IEnumerable(Of Type)
        Get
            Return GetType(FunctionName).ConcreteTypes
        End Get
    End Property

    ''' <summary>
    ''' The group a function is listed under: "Aggregate" for an aggregation, "Crono" for a function
    ''' of the language's own, "Sql" for the rest (and for names the language doesn't hold).
    ''' </summary>
    Public Shared Function GetFunctionCategory(name As String) As String
        Dim fnType = AllFunctionNameTypes.FirstOrDefault(Function(t) String.Equals(t.GetDescription, name, StringComparison.OrdinalIgnoreCase))
        If fnType Is Nothing Then Return "Sql"
        If GetType(AggregationFunctionName).IsAssignableFrom(fnType) Then Return "Aggregate"
        If GetType(CronoFunctionName).IsAssignableFrom(fnType) Then Return "Crono"
        Return "Sql"
    End Function

End Class
