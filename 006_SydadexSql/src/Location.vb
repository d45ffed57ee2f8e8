' Pairs a file with a line number; the constructor stores both without validation.
Imports System.IO

Public Class Location
    Public Property File As FileInfo
    Public Property LineNumber As Integer

    Public Sub New(ByVal file As FileInfo, ByVal line As Integer)
        Me.File = file
        Me.LineNumber = line
    End Sub
End Class
