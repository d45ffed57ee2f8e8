' Writes a string sequence as a flow-style list: each item is double-quoted, the items are joined
' by commas, and the whole is wrapped in brackets, so a and b give a bracketed "a","b".
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports Sydadex.Sql

Friend Class StringListYamlSerializer
    Inherits YamlSerializer(Of IEnumerable(Of String))

    Public Sub New(value As IEnumerable(Of String))
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
Return Me.Value.Cast(Of String).Select(Function(i) i.EntrecomillaDoble).JoinComma.AddBrackets
End Function

End Class
