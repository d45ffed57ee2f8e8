''' <summary>
''' Supplies the CROSS APPLY keyword as its SQL code, and returns Nothing from SuperQuery whatever
''' the config.
''' </summary>
Friend Class CrossApplyUsingOption
    Inherits UsingOption
    Public Sub New()
    End Sub
    Public Overrides Function SuperQuery(config As Config) As String
        Return Nothing
    End Function
    Friend Overrides Function Code(config As Config) As SqlString
        Return "CROSS APPLY"
    End Function
End Class
