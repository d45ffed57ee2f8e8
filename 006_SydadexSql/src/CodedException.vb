Imports Crono

''' <summary>
''' Excepción con un mensaje formateado a partir de un código de error definido
''' en <see cref="ErrorCodes"/>. Las entradas del catálogo se cargan desde archivos
''' <c>.md</c> incrustados para cada idioma soportado.
''' </summary>
Public Class CodedException
	Inherits CronoException

	Private _Args As Object()

	Public ReadOnly Property Args() As Object()
		Get
			Return _Args
		End Get
	End Property

	''' <summary>
	''' Crea la excepción con el <paramref name="code"/> y los parámetros de la plantilla.
	''' </summary>
	Public Sub New(code As String, ParamArray args As Object())
		' No base message is passed, so the text is looked up in the catalog each time Message
		' is read.
		Me.Code = code
		_Args = args
	End Sub

	''' <summary>Versión para envolver una excepción interna.</summary>
	Protected Sub New(code As String, innerException As Exception, args As Object())
		MyBase.New(innerException)
		Me.Code = code
		_Args = args
	End Sub

	''' <summary>
	''' Resumen formateado (Título + Descripción) admitiendo cambio de
	''' idioma en runtime. Los <paramref name="args"/> del constructor se
	''' sustituyen en las llaves del texto.
	''' </summary>
	Public Overrides ReadOnly Property Message As String
		Get
			' Falls back to the bare code when the code is not registered. Placeholders are
			' filled on each read, so the text follows the culture current at that moment.
			Dim text = If(Me.ErrorInfo?.Summary, Code)
			Return Sydadex.Sql.ErrorInfo.FormatText(text, Args)
		End Get
	End Property

End Class
