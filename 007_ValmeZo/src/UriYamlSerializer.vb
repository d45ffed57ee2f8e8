' Serializes a Uri as its plain ToString text, with no quoting added.
Option Strict On
Option Explicit On
Option Infer On

Imports System

Imports Sydadex.Sql

Friend Class UriYamlSerializer
    Inherits YamlSerializer(Of Uri)

    Public Sub New(value As Uri)
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
Return Me.Value.ToString
End Function

End Class
