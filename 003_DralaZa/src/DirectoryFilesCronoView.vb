' Lists the files of one directory as a table with one row per file, holding the path relative to
' that directory, name parts, size, depth, modification time and, on request, an MD5 column. The
' directory name is first passed through Replace with the engine context, and the search follows
' Pattern and AllDirectories. Table builds on the schema from EmptyTable, so the value order in
' each row must follow that schema's column order.
Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

<Name("Crono$directory_files")>
Public Class DirectoryFilesCronoView
    Inherits DataTableCronoView
    Implements EtlCronoView

    Public Shadows Const ViewName As String = "crono.directory_files"
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier
    Public Property DirectoryName As String
    Public Property Pattern As String = "*.*"
    Public Property AllDirectories As Boolean = False
    Public Property IncludeHash As Boolean = False

    ''' <summary>
    ''' Lower-case forms of the column names that EmptyTable creates.
    ''' </summary>
    Public Const PathColumnName = "path"
    Public Const NameColumnName = "name"
    Public Const NamewithoutextensionColumnName = "namewithoutextension"
    Public Const ExtensionColumnName = "extension"
    Public Const LengthColumnName = "length"
    Public Const LevelColumnName = "level"
    Public Const ModificationdateColumnName = "modificationdate"

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim table As New DataTable()
            table.AddColumn(Of String)("Path")
            table.AddColumn(Of String)("Name")
            table.AddColumn(Of String)("NameWithoutExtension")
            table.AddColumn(Of String)("Extension")
            table.AddColumn(Of Long)("Length")
            table.AddColumn(Of Integer)("Level")
            table.AddColumn(Of Date)("ModificationDate")
            Return table
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim directory = Me.DirectoryName.Replace(context?.EngineContext).ToDirectoryInfo

        Dim dt = Me.EmptyTable
        ' The hash column is appended after the seven fixed columns, which matches the hash value
        ' being added last to each row.
        If Me.IncludeHash Then
            dt.AddColumn(Of String)("MD5")
        End If
        Dim searchOption As SearchOption = If(Me.AllDirectories, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
        For Each archivo In directory.GetFiles(Me.Pattern, searchOption)
            ' Files whose full path contains a \.git\ segment, or that are themselves named .git,
            ' are left out of the listing.
            If archivo.FullName.Contains("\.git\") OrElse archivo.Name = ".git" Then
                Continue For
            End If
            Dim ruta = directory.RelativePath(archivo)
            ' Depth below the listed directory: a relative path that splits into one part gives 0,
            ' and one that splits into two parts, such as sub\a.txt, gives 1.
            Dim Level = ruta.SplitSlashes.Count - 1
            ' Length, Level and ModificationDate are turned into strings here, and the DataTable
            ' converts them back to each column's type when the row is added, so this order must
            ' match EmptyTable.
            Dim lstValues = New String() {ruta,
                                          archivo.Name,
                                          archivo.NameWithoutExtension,
                                          archivo.Extension,
                                          archivo.Length,
                                          Level,
                                          archivo.ModificationDate
                                          }.ToList
            If Me.IncludeHash Then
                lstValues.Add(archivo.Md5Hash)
            End If

            dt.Rows.Add(lstValues.ToArray)
        Next
        Return dt
    End Function

End Class
