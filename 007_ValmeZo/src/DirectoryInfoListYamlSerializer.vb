' Converts directory lists to YAML text and back. Serialize renders the list as text and
' YAML-serializes it, while the attribute-marked Deserialize builds one DirectoryInfo per line and
' returns a materialized list.
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq

Imports Sydadex.Sql

Friend Class DirectoryInfoListYamlSerializer
    Inherits YamlSerializer(Of IEnumerable(Of DirectoryInfo))

    Public Sub New(value As IEnumerable(Of DirectoryInfo))
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
Return Me.Value.NiceToString.YamlSerialize
End Function

<Deserialize>
Public Shared Function Deserialize(value As String) As IEnumerable(Of DirectoryInfo)
Dim lineas = value.Lines
Return lineas.Select(Function(line) New DirectoryInfo(line)).ToList
End Function
End Class
