'Los objetos indexables se almacenan en memoria temporalmente (caché).
'Al invocar a Memoria.CopiaDe(obj) se devuelve una copia del objeto indexable
'si obj está indexado en memoria y tiene un valor en IndexCode
'El método IIndexable.AfterMemoryCopy() se invoca tras hacer la copia de memoria. Si ThrowException=true se produce una exception
Public Interface IIndexable
    ''' <summary>
    ''' The copy from memory is only made when this returns a value.
    ''' </summary>
    Function IndexCode() As String
    Sub AfterMemoryCopy()
End Interface
