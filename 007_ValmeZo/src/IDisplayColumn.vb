' A display column's look and behaviour: colours, font, visibility, sorting, alignment, header
' filtering and how it is charted as a series. IsUsable and ListOfValues are read-only and marked
' NoSerialize.
Imports Sydadex.Sql

Public Interface IDisplayColumn
    Inherits IColumnBase

    ReadOnly Property FieldName As String
    Property BackgroundColor As NamedColor
    Property FontProperties As IFontProperties
    Property IsVisible As Boolean
    Property SortIndex As Integer
    Property SortMode As OrderMode
    Property ChartSerieType As PanelType
    Property ChartShowOnSecondaryAxis As Boolean
    Property Alignment As Alignment
    Property AllowHeaderFiltering As Boolean
    Property ChartStack As String

    <NoSerialize>
    ReadOnly Property IsUsable As Boolean

    <NoSerialize>
    ReadOnly Property ListOfValues As List(Of Object)

End Interface
