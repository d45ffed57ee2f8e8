Imports System.Net
Imports System.Net.Http
Imports ValmeZo

Public Module ExtensionesDeObject_Data

	''' <summary>
	''' Serializes with JsonSydadexSerialize and returns it as JSON; the status defaults to 200
	''' OK.
	''' </summary>
	<Runtime.CompilerServices.Extension>
	Public Function ToJsonHttpResponseMessage(Of T)(ByVal obj As T, Optional ByVal statusCode As HttpStatusCode = HttpStatusCode.OK) As HttpResponseMessage
		Return JsonConverter.JsonSydadexSerialize(obj).ToHttpResponseMessage(MimeType.Json, statusCode)
	End Function

End Module
