''' <summary>
''' Pairs a source file with a line number; both stay settable afterwards.
''' </summary>
Public Class Location

    Property File As System.IO.FileInfo
    Property LineNumber As Integer

    Sub New(ByVal archivo As System.IO.FileInfo, ByVal line As Integer)
        Me.File = archivo
        Me.LineNumber = line
    End Sub

End Class
