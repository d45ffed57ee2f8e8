' Typed base that holds the value, while subclasses implement Serialize, which outside code can
' call only through IYamlSerializer. The attribute tags static Deserialize methods.
Option Strict On
Option Explicit On
Option Infer On

Imports System

Imports Sydadex.Sql

Public Class DeserializeAttribute
    Inherits Attribute
End Class

Public MustInherit Class YamlSerializer(Of T)
    Implements IYamlSerializer

    Public Property Value As T

    Public Sub New(item As T)
        Me.Value = item
    End Sub

    Protected MustOverride Function Serialize() As String Implements IYamlSerializer.Serialize

End Class
