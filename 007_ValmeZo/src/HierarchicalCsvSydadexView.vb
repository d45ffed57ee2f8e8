' Parses CSV text from CsvSydadexViewBase into a hierarchical table by configuring a
' CsvToTableBuilder with index, parent index, level, hierarchy and id column names. The
' constructor fills default names for all but IdColumnName and Separator, and GetTableBuilder
' copies them into the builder that Table then runs.
Imports Sydadex.Sql

<Name("Sydadex$HierarchicalCsv")>
Public Class HierarchicalCsvSydadexView
    Inherits CsvSydadexViewBase
    Implements EtlSydadexView

    Public Const ViewName = "sydadex.hierarchicalcsv"

    Public Const DEFAULT_INDEX_COLUMN_NAME As String = "Index"
    Public Const DEFAULT_PARENT_INDEX_COLUMN_NAME As String = "ParentIndex"

    Public Const DEFAULT_INDEX_HIERARCHY_COLUMN_NAME As String = "IndexHierarchy"

    Public Shared ReadOnly Identifier As Sql.IIdentifier = "sydadex.hierarchicalcsv".ToIdentifier
    Sub New()
        WithColumnNames = True
        IndexColumnName = DEFAULT_INDEX_COLUMN_NAME
        ParentIndexColumnName = DEFAULT_PARENT_INDEX_COLUMN_NAME
        LevelColumnName = "Level"
        IndexHierarchyColumnName = DEFAULT_INDEX_HIERARCHY_COLUMN_NAME
        IdHierarchyColumnName = "IdHierarchy"
        ParentIdColumnName = "Parent"
    End Sub

    Public Property Separator As String
    Public Property WithColumnNames As Boolean
    Public Property IndexColumnName As String
    Public Property ParentIndexColumnName As String
    Public Property LevelColumnName As String

    Public Property IndexHierarchyColumnName As String
    Public Property IdHierarchyColumnName As String
    ''' <summary>
    ''' Left Nothing by default; setting it also makes GetTableBuilder pass IdHierarchyColumnName on
    ''' to the builder.
    ''' </summary>
    Public Property IdColumnName As String

    Public Property ParentIdColumnName As String

    Public Overrides Function [Table](context As TranspileContext) As DataTable
        ' Unlike CsvSydadexView, the text is not trimmed line by line before parsing.
        Dim csvText = CSV(context.EngineContext)
        Dim res = GetTableBuilder(csvText).Table
        Return res

    End Function

    ''' <summary>
    ''' Public so a caller can get the configured builder for any CSV text, not only this view's
    ''' source, and read or adjust it before asking for its table.
    ''' </summary>
    Public Function GetTableBuilder(csv As String) As CsvToTableBuilder

        Dim builder = New CsvToTableBuilder(csv) With {
            .WithColumnNames = Me.WithColumnNames,
            .Separator = Me.Separator,
            .IndexColumnName = Me.IndexColumnName,
            .ParentIndexColumnName = Me.ParentIndexColumnName,
            .LevelColumnName = Me.LevelColumnName,
            .IndexHierarchyColumnName = Me.IndexHierarchyColumnName,
            .IdColumnName = Me.IdColumnName,
            .ParentIdColumnName = Me.ParentIdColumnName
        }

        ' Without an id column the builder keeps its own IdHierarchyColumnName, so the default
        ' "IdHierarchy" set in the constructor is not passed on.
        If Me.IdColumnName IsNot Nothing Then
            builder.IdHierarchyColumnName = Me.IdHierarchyColumnName
        End If

        Return builder

    End Function


End Class
