' Links an Excel XmlMap to a query text and a catalog location, and stores that link as a custom
' XML node named "Binding". One constructor reads the node back from a workbook, finding the map
' by name and taking the catalog either from the older path attribute or from a serialized
' location. The other builds the link from a Query object. ToXml writes the map name, query and
' serialized location as attributes, and never writes the path attribute.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports ValmeZo
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Namespace QuanoRex.Model
    <Obsolete("Esta clase ha sido sustituida por ExcelQuery (feb 2020). Se podrá borrar en feb 2021.")>
    Public Class SydadexXMLPartBinding
        Public Const ElementName As String = "Binding"
        Public Const CatalogPathAtt As String = "CatalogPath"

        Public Property XmlMap As XmlMap

        <Obsolete("21/03/2019 - Se empieza a migrar para usar CatalogLocation")> _
        Private Property CatalogPath As String

        Public Property CatalogLocation As IReadableFileLocation
        Public Property Query As String
        Public Property XmlMapName As String

        Public Sub New(wb As Workbook, nodo As CustomXMLNode)
            XmlMapName = nodo.GetAttribute("XmlMapName")
            ' SingleOrDefault yields Nothing when no map has that name and throws when several
            ' maps share it.
            XmlMap = (From map As XmlMap In wb.XmlMaps
                      Where map.Name = XmlMapName).SingleOrDefault

            ' A non-empty path attribute takes priority over the serialized location. Nodes
            ' written by ToXml lack that attribute, so they always take the deserialize branch.
            CatalogPath = nodo.GetAttribute(CatalogPathAtt)
            If CatalogPath.IsNullOrEmpty Then
                CatalogLocation = nodo.DeserializeAttribute(Of IReadableFileLocation)("CatalogLocation")
            Else
                CatalogLocation = CatalogPath.ToFileLocation
            End If

            Query = nodo.GetAttribute("Query")
        End Sub

        Public Sub New(c As Query, xmlMap As XmlMap, catLocation As IReadableFileLocation)
            Me.XmlMap = xmlMap
            ' A missing map leaves XmlMapName as Nothing rather than throwing.
            Me.XmlMapName = Me.XmlMap?.Name
            Me.Query = c.RenreVoSinGuids.Zip
            Me.CatalogLocation = catLocation
        End Sub


        Public Function ToXml() As XElement
            Dim resultado As New XElement(ElementName)
            resultado.AddAttribute("XmlMapName", Me.XmlMapName)
            resultado.AddAttribute("Query", Me.Query)
            ' CatalogLocation is dereferenced without a check, so it must be set before ToXml is
            ' called.
            resultado.AddAttribute("CatalogLocation", Me.CatalogLocation.SydadexSerialize.EnUnaLinea)
            Return resultado
        End Function

    End Class

End Namespace
