' Serializes a nested configuration object as the YAML header text of a dictionary built from it.
Option Strict On
Option Explicit On
Option Infer On

Imports System

Imports Sydadex.Sql

Friend Class ConfigYamlSerializer
    Inherits YamlSerializer(Of IYamlConfig)

    Public Sub New(value As IYamlConfig)
        MyBase.New(value)
    End Sub

Protected Overrides Function Serialize() As String
Dim dic As New YamlDictionary(Me.Value)
Return dic.YamlHeader
End Function

End Class
