' Builds a one-line column declaration from an IFieldInfo, for example "Id int IDENTITY NOT NULL";
' IDENTITY appears only for identity columns.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeFieldInfo

	<Extension>
	Public Function NameWithDataType(fieldInfo As IFieldInfo) As String
		Dim result = New List(Of String)
		result.Add(fieldInfo.Name)
		result.Add(fieldInfo.DataType)
		If fieldInfo.IsIdentity Then result.Add("IDENTITY")
		result.Add(If(fieldInfo.IsNullable, "NULL", "NOT NULL"))
		Return result.Join(" ")
	End Function

End Module
