' Declares the persisted settings of the ETL application: the selected view, where the preview
' sits, and one column set per grid kind. It also declares the per-column grid state and a
' contract for editors that expose the file they edit. The SDL attributes carry a label and, for
' column info, the InOneLine mode.
Imports Sydadex.Sql

Namespace Sydadex.Etl
<SDL("APP CONFIGURATION")> Public Interface IAppConfiguration
    Property SelectedViewName As String
    Property PreviewLocation As PreviewLocation
    Property TableColumns As TableColumns
    Property ProcedureColumns As ProcedureColumns
    Property OtherColumns As OtherColumns
    Property FileColumns As FileColumns
    Property ImplementationColumns As ImplementationColumns
    Property JobColumns As JobColumns
End Interface

<SDL("GRID COLUMN INFO", SerializationModes.InOneLine)> Public Interface IGridColumnInfo
    Property Id As String
    ''' <summary>
    ''' The sort direction uses the DevExpress grid enum; SortIndex and Visible are kept next to it
    ''' per column.
    ''' </summary>
    Property SortOrder As DevExpress.Data.ColumnSortOrder
    Property SortIndex As Integer
    ''' <summary>
    ''' Amplada de la columna
    ''' </summary>
    Property Width As Double
    Property Visible As Boolean
End Interface

Public Enum PreviewLocation
    Right
    Bottom
    None
End Enum

Public Interface IFileEditor
    ReadOnly Property File As IO.FileInfo
End Interface

End Namespace
