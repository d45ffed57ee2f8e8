Imports Sydadex.Sql

''' <summary>
''' Turns one element of a CML document into the XML nodes it stands for (CmlJsonTableConverter: a JSON table).
''' </summary>
Public MustInherit Class CmlConverter

    Protected Sub New(element As ICmlElement)
        Me.Element = element
    End Sub

    Public ReadOnly Property Element As ICmlElement

    Public MustOverride Function Evaluate(engine As EngineContext) As IEnumerable(Of Xml.Linq.XNode)

End Class
