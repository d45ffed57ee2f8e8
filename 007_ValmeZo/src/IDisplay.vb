Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports System.Text.Json

Public Interface IDisplay
    Property AlternativeText As String
    Property IsMail As Boolean
    ReadOnly Property HtmlElements As IEnumerable(Of XElement)
    ReadOnly Property DisplayElement As XElement
    ''' <summary>
    ''' Despite its name, this is a property. JsonElement is a structure, so it can never be
    ''' Nothing; an empty result shows ValueKind Undefined.
    ''' </summary>
    ReadOnly Property GetJson As JsonElement
    ReadOnly Property Source As IDisplaySource
    ''' <summary>
    ''' The rows the display shows, read from its Source.
    ''' </summary>
    ReadOnly Property Table As DataTable

End Interface
