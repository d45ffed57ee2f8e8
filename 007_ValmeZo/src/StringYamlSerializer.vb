' Serializes single strings for YAML, quoting only the values a reader could mistake for something
' else, and reverses that when reading. IsYamlConfusing decides the case in both directions.
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports System.Linq
Imports Sydadex.Sql

Friend Class StringYamlSerializer
    Inherits YamlSerializer(Of String)

    Public Sub New(value As String)
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
If StringYamlSerializer.IsYamlConfusing(Me.Value) Then
Return EntrecomillaDobleOrSimple(Me.Value)
Else
Return Me.Value
End If
End Function

Public Shared Function IsYamlConfusing(value As String) As Boolean
' Multi-line text is never quoted here. Values that are all digits or NULL-like would otherwise
' read back as numbers or null.
If value.LinesCount > 1 Then Return False
If value.AreAllDigits Then Return True
If value.EsEquivalente("NULL") Then Return True
If value.Length > 1 AndAlso value.First.IsIn("'"c, """"c) Then
Dim pri = value.First
Dim last = value.Last
Dim cant = value.Count(Function(c) c = pri)
' A value already wrapped in matching quotes, like 'abc', counts: it has the same quote first and
' last and exactly two of it. 'a'b' has three and does not count.
Return pri = last AndAlso cant = 2
End If
Return False
End Function

Public Function EntrecomillaDobleOrSimple(txt As String) As String

Dim tieneComillaDoble As Boolean = txt.Contains(ChrW(34))
Dim tieneComillaSimple As Boolean = txt.Contains("'")

If Not tieneComillaDoble Then
Return txt.EntrecomillaDoble()
ElseIf Not tieneComillaSimple Then
Return txt.EntrecomillaSimple()
Else
Return txt.Replace(ChrW(34), "'").EntrecomillaDoble()
End If

End Function

Public Shared Function Deserialize(serialized As String) As String

If IsYamlConfusing(serialized) Then
Return serialized.QuitaComillas
Else
Return serialized.RemoveTab
End If
End Function

End Class
