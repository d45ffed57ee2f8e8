Partial Friend Class IdentifierValue

    ''' <summary>
    ''' The value of a name that the config's dictionary holds (a variable @name, or a column of the row the dictionary
    ''' was made from): its expression evaluated with the same config. Any other name has no value here.
    ''' </summary>
    Friend Overrides Function Evaluate(config As Config) As Object
        If config?.Dictionary IsNot Nothing AndAlso Not Name.StartsWith("@@") AndAlso config.Dictionary.ContainsVariable(Name) Then
            Dim value = config.Dictionary.ItemVariable(Name)
            If value Is Nothing Then Return DBNull.Value
            Return value.Evaluate(config)
        End If
        Return MyBase.Evaluate(config)
    End Function

End Class
