' Serializes an arbitrary object as JSON and collapses the result onto one line, so it fits a
' single YAML value.
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports Sydadex.Sql

Friend Class JsonYamlSerializer
    Implements IYamlSerializer

    Public Property Value As Object

    Public Sub New(value As Object)
        Me.Value = value
    End Sub

Public Function Serialize() As String Implements IYamlSerializer.Serialize
Return ExtensionesDeObject_Common.JsonSerialize(Me.Value).EnUnaLinea
End Function

End Class
