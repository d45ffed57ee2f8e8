' Runs the Data query through the engine's connection and returns the rows as an XML HTTP
' response. XDocument builds a Root element with one element per row, named after the table,
' holding a child per column; GetResponse ignores the path.
Imports System.Net.Http
Imports System.Xml.Linq
Imports System.Xml
Imports Sydadex.Sql
<SDL("XML")>
Public Class XmlFile
    Implements IHttpResponseCreator

    Public Property Culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
    Public Property Data As IQueryStatement

    Public Function GetTable(engine As EngineContext) As DataTable
        Return engine.Connection.ExecuteQuery(Me.Data, engine)
    End Function

    Function XDocument(engine As EngineContext) As XDocument
        Dim tb As DataTable = Me.GetTable(engine)
        Dim doc As New XDocument
        Dim root = doc.AddElement("Root")

        For Each r As DataRow In tb.Rows
            ' EncodeName escapes characters not allowed in XML names, so "Order Date" becomes
            ' "Order_x0020_Date".
            Dim element = root.AddElement(XmlConvert.EncodeName(tb.TableName))
            For Each c As DataColumn In tb.Columns
                Dim ChildElement = element.AddElement(XmlConvert.EncodeName(c.ColumnName))
                ' A null leaves the column element present but empty; other values go through
                ' ToInvariant with Culture.
                If Not r.IsNull(c) Then
                    ChildElement.AddText(r.ToInvariant(c, Me.Culture))
                End If
            Next
        Next
        Return doc
    End Function


    Function GetResponse(path As PathString, engine As EngineContext) As System.Net.Http.HttpResponseMessage Implements IHttpResponseCreator.GetResponse
        Return XDocument(engine).ToXmlResponseMessage()
    End Function

End Class
