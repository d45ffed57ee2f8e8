''' <summary>Tipos de resultados, respuesta de una petición a la API LogUnify</summary>
<Obsolete("¿Que es este fichero? Solo se usa en tests.")>
Public Enum ActionResultType
	''' <summary>Indica que la operación se ha realizado sin problemas.</summary>
	Done

End Enum

''' <summary>
''' Kind of data in an API response. None is 0, the default.
''' </summary>
Public Enum ActionResultDataType
	None
	Table
	HTML
End Enum
