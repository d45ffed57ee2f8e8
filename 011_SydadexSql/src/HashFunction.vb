''' <summary>
''' Base for hash functions: evaluates its one argument, passes Undefined through unchanged, and
''' otherwise hashes the value's text through CalculateHash; the result becomes a constant in SQL.
''' </summary>
Friend MustInherit Class HashFunction
    Inherits JustCronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Friend Overrides Function Evaluate(args As IEnumerable(Of Expression), config As Config) As Object
        VerifyArgumentCount(1)
        Dim value = args.ElementAt(0).Evaluate(config)
        If value Is Undefined.Value Then Return Undefined.Value
        Return Me.CalculateHash(value.ToString)
    End Function

    Public MustOverride Function CalculateHash(value As String) As String

End Class
