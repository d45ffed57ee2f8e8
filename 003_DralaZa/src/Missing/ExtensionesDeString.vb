Imports AngleSharp
Imports AngleSharp.Html.Parser
Imports AngleSharp.Xhtml
Imports ValmeZo
Imports Sydadex.Sql

Public Module ExtensionesDeString

    ''' <summary>CREATE TABLE of the given table with the columns of a Parquet file.</summary>
    Public Function GetCreateTableFromParquet(file As System.IO.FileInfo, table As IIdentifier, dialect As SqlDialect) As String
        Using reader As New ParquetDataReader(file.ToFileLocation)
            Return table.CreateTableRenreVo(reader.GetSchemaTable, dialect)
        End Using
    End Function

    ''' <summary>An HTML page as a well-formed XHTML document (parsed as a browser does), to query with paths.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToXHTML(html As String) As XDocument
        Dim document = New HtmlParser().ParseDocument(html)
        Return XDocument.Parse(document.DocumentElement.ToHtml(New XhtmlMarkupFormatter))
    End Function

End Module
