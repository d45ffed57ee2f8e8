' Lists the files under the directory named by Location as a table with one row per file. Pattern
' filters names, and AllDirectories chooses between the top directory only and all subdirectories;
' each row holds the file's location, its path relative to Location, name parts and nesting level,
' in the column order EmptyTable declares.
Imports Sydadex.Sql

<Name("Sydadex$Files")>
Public Class FilesSydadexView
    Inherits DataTableCronoView
    Implements EtlSydadexView

    Public Const ViewName = "sydadex.files"

    Public Const LocationColumnName = "location"

    Public Const PathColumnName = "path"

    Public Const NameColumnName = "name"

    Public Const NamewithoutextensionColumnName = "namewithoutextension"

    Public Const ExtensionColumnName = "extension"

    Public Const LevelColumnName = "level"

    Public Shared ReadOnly Identifier As IIdentifier = "sydadex.files".ToIdentifier

#Region "Columns"

    Friend Const NameWithoutExtension = "NameWithoutExtension"
#End Region

    Sub New()
        Pattern = "*.*"
        AllDirectories = False
    End Sub

    Public Property Location As String
    Public Property Pattern As String

    Public Property AllDirectories As Boolean

    ''' <summary>
    ''' A new table is built on each call, so Table can fill the result without touching other
    ''' callers' tables.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim result As New DataTable
            result.AddColumn(Of String)(NameOf(Location))
            result.AddColumn(Of String)("Path")
            result.AddColumn(Of String)("Name")
            result.AddColumn(Of String)(NameWithoutExtension)
            result.AddColumn(Of String)("Extension")
            result.AddColumn(Of Integer)("Level")
            Return result
        End Get

    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable

        Dim directory = Me.Location.ToDirectoryLocation(context.EngineContext)

        Dim result As DataTable = Me.EmptyTable

        For Each file In directory.GetFiles(Me.Pattern, If(Me.AllDirectories, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly))
            Dim relativePath = directory.RelativePath(file)
            ' Level counts the slash-separated parts of the relative path minus one: "c.txt" gives
            ' 0 and "a/b/c.txt" gives 2.
            Dim level As Integer = relativePath.SplitSlashes.Count - 1
            Dim row = {file.Localizator, relativePath, file.Name, file.NameWithoutExtension(),
            file.Extension, level}.ToList

            result.Rows.Add(row.ToArray)

        Next

        Return result

    End Function

End Class
