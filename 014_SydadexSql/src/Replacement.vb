''' <summary>
''' Stores a key/value pair and reads any non-empty key back with a single "@@" prefix; IsValid
''' checks that normalized form.
''' </summary>
Public Class Replacement
    Implements IReplacement

    Private _Key As String

    Sub New()
    End Sub


    Sub New(key As String, value As String)
        Me.Key = key
        Me.Value = value
    End Sub


    Public Property Key As String Implements IReplacement.Key
        Get
            If String.IsNullOrEmpty(Me._Key) Then Return String.Empty
            ' Trims first and then strips every leading "@", so " @x " reads as "@@x".
            Return "@@" & Me._Key.Trim.TrimStart("@"c)
        End Get
        Set(value As String)
            Me._Key = value
        End Set
    End Property


    Public Property Value As String = String.Empty Implements IReplacement.Value


    ''' <summary>
    ''' Requires a name after "@@" and no inner spaces.
    ''' </summary>
    Public Function IsValid() As Boolean
        ' A key made only of "@" characters reads as "@@", which has length 2 and fails.
        Return Me.Key.Length > 2 AndAlso Not Me.Key.Contains(" ")
    End Function

End Class
