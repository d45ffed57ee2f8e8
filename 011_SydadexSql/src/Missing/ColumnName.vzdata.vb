Partial Class ColumnName

    ''' <summary>
    ''' A one-part name with a single leading "@" (not "@@") is a variable: IdentifierValue.Code writes the value the
    ''' dictionary holds for it (ExpressionDictionary.ApplyValues, the engine's variables) in its place.
    ''' </summary>
    Friend Overrides ReadOnly Property IsVariableName As Boolean
        Get
            Return Name IsNot Nothing AndAlso Name.StartsWith("@") AndAlso Not Name.StartsWith("@@") AndAlso Not Name.Contains(".")
        End Get
    End Property

End Class
