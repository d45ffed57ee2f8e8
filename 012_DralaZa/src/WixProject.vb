' Wraps a project file and matches a given version against this project's major, minor and build
' numbers.
Imports System.IO

Partial Public Class WixProject

    Private ReadOnly FileInfo As FileInfo

    Public Function FileName() As String
        Return FileInfo.FullName
    End Function

    Public Sub New(fi As FileInfo)
        FileInfo = fi
    End Sub

    Public Function Es(v As Version)
        Return Version().ToString(3) = v.ToString(3)
    End Function


End Class
