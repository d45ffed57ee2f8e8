Imports System.Net
Imports System.Net.Http

''' <summary> Extensiones para la generación de HttpResponseMessage en NET</summary>
Public Module ExtensionesDeStatusCode

    <Runtime.CompilerServices.Extension>
    Public Function NumberAndText(status As HttpStatusCode) As String
        Dim number = CInt(status)
        Dim text = status.ToString
        Dim label = $"{number} {text}"
        ' Codes not judged successful get an "Error " prefix, so 404 gives "Error 404
        ' NotFound". A number with no enum name repeats itself, so 499 gives "499 499".
        Return If(status.IsSuccessStatusCode, label, "Error " & label)
    End Function

    ''' <summary>
    ''' Produce un mensaje HttpResponseMessage en función del estado proporcionado. En caso de
    ''' error interno 500 o de página no encontrada 404 devuelve la página HTML correspondiente.
    ''' En el resto devuelve un mensaje de texto con el código HTTP y su literal.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToHttpResponseMessage(status As HttpStatusCode) As HttpResponseMessage
        ' Only 404 and 500 get an HTML page. Every other code gets a plain-text body built
        ' from NumberAndText.
        If status = System.Net.HttpStatusCode.NotFound Then
            Return CommonResources.Response404.ToHtmlResponseMessage(status)
        ElseIf status = System.Net.HttpStatusCode.InternalServerError Then
            Return CommonResources.Response500.ToHtmlResponseMessage(status)
        Else
            Return ToTextResponseMessage(status)
        End If
    End Function

    ''' <summary>
    ''' Produce un mensaje HttpResponseMessage que incluye el texto json proporcionado con el estado indicado.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToJsonResponseMessage(status As HttpStatusCode, json As String) As HttpResponseMessage
        Return json.ToJsonResponse(status)
    End Function

    ''' <summary>
    ''' Produce un mensaje HttpResponseMessage de tipo texto indicando un error, con el estado HTTP proporcionado.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToTextResponseMessage(status As HttpStatusCode, message As String) As HttpResponseMessage
        ' The message follows the label after a colon, for example "Error 400 BadRequest:
        ' missing id".
        Return $"{status.NumberAndText}: {message}".ToTextResponse(status)
    End Function

    ''' <summary>
    ''' Produce un mensaje HttpResponseMessage de tipo texto con el código HTTP y su literal relativo.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToTextResponseMessage(status As HttpStatusCode) As HttpResponseMessage
        Return status.NumberAndText.ToTextResponse(status)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToHttpResponseMessage(status As HttpStatusCode, msg As String) As HttpResponseMessage
        Dim code = CType(status, Integer)
        ' The localized format receives the numeric code and the message as its two arguments.
        Return String.Format(Language.Literals.ErrorParameterParameter, code, msg).ToTextResponse(status)
    End Function

End Module
