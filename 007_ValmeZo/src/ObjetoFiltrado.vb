''' <summary>
''' A string-keyed dictionary of objects, and a pairing of a business item with a sequence of filter
''' objects.
''' </summary>
Public Class ObjectDictionary
    Inherits StringDictionary(Of Object)

    Public Sub New()
    End Sub
End Class

Public Class ObjetoFiltrado
    Public ReadOnly Objeto As ICommonBusinessItem
    Public ReadOnly Filtros As IEnumerable(Of Object)

    Public Sub New(o As ICommonBusinessItem, f As IEnumerable(Of Object))
        Me.Objeto = o
        Me.Filtros = f
    End Sub
End Class
