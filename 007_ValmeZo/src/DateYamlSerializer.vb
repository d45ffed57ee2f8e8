' Serializes a DateTime for YAML output by reusing the JSON serialization, so dates share its
' format.
Option Strict On
Option Explicit On
Option Infer On

Imports System

Imports Sydadex.Sql

Friend Class DateYamlSerializer
    Inherits YamlSerializer(Of DateTime)

    Public Sub New(value As DateTime)
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
Return Me.Value.JsonSerialize
End Function

End Class
