' Serializes any input as the lowercase YAML literal null; the constructor ignores its argument.
Option Strict On
Option Explicit On
Option Infer On

Imports System
Imports Sydadex.Sql

Friend Class NullYamlSerializer
	Implements IYamlSerializer

		Public Sub New(obj As Object)

		End Sub

		Public Function Serialize() As String Implements IYamlSerializer.Serialize
			Return "NULL".ToLower
		End Function
	End Class
