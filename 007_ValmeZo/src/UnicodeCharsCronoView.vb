' Serves a Unicode character list parsed from an embedded CSV resource as a view. The base query
' is wrapped so each code point also gets a six-digit hex form and its character.
Imports System.Text
Imports Sydadex.Sql

''' <summary>
''' Codigos unicode   
''' </summary>
<Name("crono$unicode_chars")>
Public Class UnicodeCharsCronoView
    Inherits DataTableCronoView
    Implements MiscCronoView
    Public Const ViewName As String = "crono.unicode_chars"
    Public Const CodePointColumnName As String = "code_point"
    Public Const GroupColumnName As String = "group"
    Public Const NameColumnName As String = "name"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

    Public Overrides Function RenreVo(request As TranspileContext) As String
        Dim b As New StringBuilder
        ' The Hex column casts the code point to binary(3) and converts it with style 2 to six hex
        ' digits without a prefix, so 65 gives 000041.
        b.AppendLine("
SELECT
  CodePoint,
  convert(char(6),cast(CodePoint as binary(3)),2) [Hex],
  uchar(CodePoint) [Char],
  [Group],
 Name
from (")
        ' The base view's query is indented by Tabulado and nested as subquery a.
        b.AppendLine(MyBase.RenreVo(request).Tabulado)
        b.Append(") a")
        Return b.ToString

    End Function


    Public Overrides Function Table() As DataTable
        Return CommonResources.UnicodeCharsCSV.CsvToDataTable
    End Function
End Class
