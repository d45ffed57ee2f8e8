' Serializes any file or directory info as its ToString text, with no quoting or escaping added.
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports System.IO

Imports Sydadex.Sql

Friend Class FileYamlSerializer
    Inherits YamlSerializer(Of FileSystemInfo)

    Public Sub New(value As FileSystemInfo)
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
Return Me.Value.ToString
End Function

End Class
