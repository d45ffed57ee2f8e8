' Declares three interfaces: one yields information items, one exposes named extra properties
' through a getter and setter, and one writes text to a log.
Imports Sydadex.Sql.CronoViews

Friend Interface InformationNode
Function Information() As IEnumerable(Of InformationItem)
End Interface

Public Interface WithAdditionalProperties
Function AdditionalProperties() As IEnumerable(Of String)
	Function Getter(name As String) As Object
	Sub Setter(name As String, value As Object)
End Interface

Public Interface SimpleLog
Sub WriteLog(text As String)
End Interface
