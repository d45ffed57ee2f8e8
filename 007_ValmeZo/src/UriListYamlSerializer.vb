' Converts URI lists to YAML text and back. The attribute-marked Deserialize returns an
' unmaterialized sequence that builds one Uri per line each time it is enumerated.
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports System.Collections.Generic
Imports System.Linq

Imports Sydadex.Sql

Friend Class UriListYamlSerializer
    Inherits YamlSerializer(Of IEnumerable(Of Uri))

    Public Sub New(value As IEnumerable(Of Uri))
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
Return Me.Value.NiceToString.YamlSerialize
End Function

<Deserialize>
Public Shared Function Deserialize(value As String) As IEnumerable(Of Uri)
Dim lineas = value.Lines
Return lineas.Select(Function(line) New Uri(line))
End Function
End Class
