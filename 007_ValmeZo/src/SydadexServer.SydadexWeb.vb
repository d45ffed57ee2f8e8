' Builds server request URLs by filling the server's URL templates with zipped SQL or query text;
' ExecuteSelect and GetSchema also download the result as a DataTable, while QueryUrl and
' GetSchemaUrl only return the URL.
Imports Sydadex.Sql

Partial Public Class SydadexServer


    Public Function ExecuteSelect(sql As String) As DataTable
        Return String.Format(DataWithSchemaUrl, sql.Zip()).ToUri().DownloadDataTable()
    End Function

    Public Function GetSchema(renreVo As String) As DataTable
        ' GetSchema flattens the text to one line before zipping; GetSchemaUrl zips it as given.
        Dim sqlStr = renreVo.EnUnaLinea()

        Return String.Format(SchemaUrl, sqlStr.Zip()).ToUri().DownloadDataTable()

    End Function

    Public Function QueryUrl(renreVo As String, catLocation As IFileLocation) As String
        Dim catAddress As Uri

        ' Only server and URI locations carry an address; any other location kind throws.
        If TypeOf catLocation Is SydadexServerLocation Then
            catAddress = CType(catLocation, SydadexServerLocation).InvariantAddress
        ElseIf TypeOf catLocation Is UriLocation Then
            catAddress = CType(catLocation, UriLocation).Uri
        Else
            Throw New SydadexException(Language.Literals.CatalogNotFromUriExceptionMessage)
        End If

        ' Prepends a <<CATALOGURI = address>> tag, so the catalog address travels inside the same
        ' zipped text as the query.
        Dim transformedRenreVo = $"<<{QueryCatalogTag} = {catAddress.SydadexSerialize()}>>{renreVo}"
        Return String.Format(DataUrl, transformedRenreVo.Zip())
    End Function

    Public Function GetSchemaUrl(renreVo As String) As String
        Return String.Format(SchemaUrl, renreVo.Zip())
    End Function

End Class
