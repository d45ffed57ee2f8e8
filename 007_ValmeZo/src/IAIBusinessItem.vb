Public Interface IAICatalog
    Property Name As String
    Property Guid As String
    ReadOnly Property Items As IEnumerable(Of IAIBusinessItem)
End Interface

''' <summary>
''' Items holds the same type, so business items form a tree of any depth.
''' </summary>
Public Interface IAIBusinessItem

    ReadOnly Property Items As IEnumerable(Of IAIBusinessItem)

    ''' <summary>
    ''' The catalog item the exporter describes.
    ''' </summary>
    ReadOnly Property BusinessItem As ICommonBusinessItem

End Interface
