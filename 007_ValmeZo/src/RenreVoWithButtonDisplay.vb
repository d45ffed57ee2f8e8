' Turns a Markdown code block into a SqlCodeBlock element plus a JSON file that holds the source
' and its Microsoft SQL transpilation. Body and Files use the same Path, so the element points at
' the emitted file.
Imports System.Xml.Linq
Imports Sydadex.Sql

Public Class RenreVoWithButtonDisplay
    Class JsonData
        Property renreVo As String
        Property compiladoSQL As String
    End Class
    ReadOnly Property Data As JsonData

    Sub New(code As MarkdownCode)
        ' The first six characters of the content's MD5 name the file, so identical blocks map to
        ' the same path.
        Hash = code.AllContent.MD5.Left(6)
        Dim mode As SqlDialect = SqlDialect.Microsoft
        Data = New JsonData With {
            .renreVo = code.Content,
            .compiladoSQL = code.Content.Transpile(mode, Nothing).JoinSpacedLines()
        }
    End Sub

    ReadOnly Property Hash As String
    ReadOnly Property Path As String
        Get
            Return "/json_sql/sql-{0}.json".ToFormatDotNet(Hash)
        End Get
    End Property

    ReadOnly Iterator Property Body As IEnumerable(Of XElement)
        Get
            Dim span = New XElement("SqlCodeBlock")
            span.AddAttribute("jsonPath", Path)
            Yield span
        End Get
    End Property


    ReadOnly Iterator Property Files As IEnumerable(Of KeyValuePair(Of String, String))
        Get
            Yield New KeyValuePair(Of String, String)(Path, Data.JsonSerialize)
        End Get
    End Property
End Class
