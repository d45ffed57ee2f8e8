' Serializes a Boolean for YAML output by reusing the shared JSON serialization of the value.
Option Strict On
Option Explicit On
Option Infer On

Imports System

Imports Sydadex.Sql

Friend Class BooleanYamlSerializer
    Inherits YamlSerializer(Of Boolean)

    Public Sub New(value As Boolean)
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
Return Me.Value.JsonSerialize
End Function

End Class
