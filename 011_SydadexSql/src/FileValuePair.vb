' Pairs a value with the text of the file it was built from, so the value can be judged stale once
' the file's content changes.
Imports Sydadex.Sql

Public Class FileValuePair(Of T)
    Property HasValue As Boolean = False

    ReadOnly Property File As IO.FileInfo

    Dim Text As String
    Dim _Data As T

    Sub New(file As IO.FileInfo)
        Me.File = file
    End Sub

    Property Value As T
        Get
            Return _Data
        End Get
        Set(value As T)
            ' Setting the value takes a snapshot of the file's current text, which IsValid later
            ' compares against.
            _Data = value
            If File.Exists Then
                Text = File.ReadAllText
            End If
            Me.HasValue = True
        End Set
    End Property

    Function IsValid() As Boolean
        Return HasValue _
                        AndAlso File.ExistsNow _
                        AndAlso File.ReadAllTextFast = Text
    End Function
End Class
