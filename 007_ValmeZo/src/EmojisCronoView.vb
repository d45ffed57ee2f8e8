' Serves an emoji table parsed from an embedded CSV resource as a view. The base query is wrapped
' in an outer select that renames the columns. That select also derives an Emoji column and one
' character column from each of the eight code-point columns.
Imports System.Text
Imports Sydadex.Sql

''' <summary>
''' Emojis 
''' </summary>
<Name("crono$Emojis")>
Public Class EmojisCronoView
    Inherits DataTableCronoView
    Implements MiscCronoView


    Public Const ViewName As String = "crono.emojis"
    Public Const GroupNameColumnName As String = "group_name"
    Public Const SubgroupNameColumnName As String = "subgroup_name"
    Public Const NameColumnName As String = "name"

    ''' <summary>
    ''' These name the eight code-point columns c1 to c8, which the outer select passes through
    ''' uchar.
    ''' </summary>
    Public Const C1ColumnName As String = "c1"
    Public Const C2ColumnName As String = "c2"
    Public Const C3ColumnName As String = "c3"
    Public Const C4ColumnName As String = "c4"
    Public Const C5ColumnName As String = "c5"
    Public Const C6ColumnName As String = "c6"
    Public Const C7ColumnName As String = "c7"
    Public Const C8ColumnName As String = "c8"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

    ''' <summary>
    ''' The base view's query is indented by Tabulado and nested as subquery a.
    ''' </summary>
    Public Overrides Function RenreVo(request As TranspileContext) As String
        Dim b As New StringBuilder
        b.AppendLine("

select 
	GroupName, 
	SubgroupName,
	Name, 
	concat(char1,char2,char3,char4,char5,char6,char7,char8) Emoji,
	uchar(c1) Char1,
	uchar(c2) Char2,
	uchar(c3) Char3,
	uchar(c4) Char4,
	uchar(c5) Char5,
	uchar(c6) Char6,
	uchar(c7) Char7,
	uchar(c8) Char8
from (")
        b.AppendLine(MyBase.RenreVo(request).Tabulado)
        b.Append(") a")
        Return b.ToString
    End Function

    ''' <summary>
    ''' Rows come from the CSV resource, parsed by CsvToDataTable each time Table is called.
    ''' </summary>
    Public Overrides Function Table() As DataTable
        Return CommonResources.EmojisCSV.CsvToDataTable
    End Function
End Class
