''' <summary>
''' Seed whose hash is a generated id; Change replaces the id, which invalidates values memorized
''' against this seed.
''' </summary>
Public Class StringGuid
    Implements ISeed

    Public Property Guid As String
    Public Sub New()
        Me.Change()
    End Sub

    Public Sub Change()
        Me.Guid = Maths.CreateGuid(10)
    End Sub

    Public Function Hash() As String Implements ISeed.Hash
        Return Me.Guid
    End Function
End Class
