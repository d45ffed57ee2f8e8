' Builds its query directly from an integer range rather than a data table. Each kept code point
' is listed with its hex, character and surrogate halves, and with Unicode, binary, HTML and T-SQL
' notations.
Imports Sydadex.Sql
''' <summary>
''' Tabla de carácteres unicode
''' </summary>
<Name("crono$unicode_table")>
Public Class UnicodeTableCronoView
    Inherits GenericCronoView
    Implements MiscCronoView

#Region "Statics"
    Public Const ViewName As String = "crono.unicode_table"
    Public Const CodepointColumnName As String = "codepoint"
    Public Const HighsurrogateColumnName As String = "highsurrogate"
    Public Const LowsurrogateColumnName As String = "lowsurrogate"
    Public Const HexColumnName As String = "hex"
    Public Const CharColumnName As String = "char"
    Public Const UnicodeColumnName As String = "unicode"
    Public Const BinColumnName As String = "bin"
    Public Const HTMLColumnName As String = "html"
    Public Const TSQLColumnName As String = "tsql"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()
#End Region


    ''' <summary>
    ''' The WHERE keeps three ranges: 0 to 0x14700, 0x16800 to 0x30000 and 0xE0001 to 0xE01EF.
    ''' </summary>
    Public Overrides Function RenreVo() As String

        ' Above 65535 the high surrogate is 0xD7C0+num/1024 and the low is 0xDC00+num%1024. For
        ' example, 128512 gives 0xD83D and 0xDE00, and TSQL then joins two nchar calls.
        Return "

select
  c.[num] AS CodePoint,
  if(c.num>65535,smallhex(0xD7C0+(c.num/1024))) highSurrogate,
  if(c.num>65535,smallhex(0xDC00+(c.num%1024))) lowSurrogate,
  CONVERT(CHAR(6), CONVERT(BINARY(3), c.[num]), 2) [hex],
  uchar(c.num)  [char],
  $'U+{hex}' 	Unicode,
  $'0x{hex}' Bin,
  $'&#x{hex}' HTML,
  if(c.num>65535,$'nchar(0x{smallhex(0xD7C0+(c.num/1024))})+nchar(0x{smallhex(0xDC00+(c.num%1024))})',$'nchar({c.num})') TSQL
from integers between 0 and 1114110 c
 WHERE  
 	c.[num] BETWEEN 0x000000 AND 0x014700 -- filter out 925,455 
  	OR c.[num] BETWEEN 0x016800 AND 0x030000 -- unmapped code
  	OR c.[num] BETWEEN 0x0E0001 AND 0x0E01EF -- points



"
    End Function

End Class
