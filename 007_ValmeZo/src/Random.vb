' Gives random integers, letters and booleans from one shared System.Random instance, seeded from
' the clock.
Imports Sydadex.Sql

Public MustInherit Class Random
    Implements IStatic

    Private Const Alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    ''' <summary>
    ''' Masking with Integer.MaxValue clears the sign bit, so the seed fits in a non-negative Int32.
    ''' </summary>
    Private Shared Rdm As New System.Random(Convert.ToInt32(Date.Now.Ticks And Integer.MaxValue))

    Public Shared Function NextInteger(maxValue As Integer) As Integer
        ' The upper bound is exclusive, so NextInteger(26) gives 0 to 25, a valid index into
        ' Alphabet.
        Return Rdm.Next(maxValue)
    End Function

    Public Shared Function NextInteger(minValue As Integer, maxValue As Integer) As Integer
        Return Rdm.Next(minValue, maxValue)
    End Function

    Public Shared Function NextLetter() As Char
        Dim random As Integer = NextInteger(Alphabet.Length)
        Return Alphabet.ElementAt(random)
    End Function

    Public Shared Function NextBoolean() As Boolean
        Return Rdm.NextDouble > 0.5
    End Function

    Public Shared Function NextLetterOrNumber() As Char
        Return If(NextBoolean(),
              CChar(NextInteger(1, 9).ToString()),
              NextLetter())
    End Function

End Class
