' Extends IQueryColumn with filtering, chart-series, data-input and hierarchy settings, annotated
' with declared defaults for serialization.
Imports Sydadex.Sql
Imports ValmeZo
Imports Cro = BellaLin
Imports Com = ValmeZo

<SDL("QUERY COLUMN", SerializationModes.Full)>
<DontSerializeDefaultValue>
<SerializationPriority(SerializationPriorities.Low)>
Public Interface ISydadexQueryColumn : Inherits Com.IQueryColumn

    ''' <summary>
    ''' The declared default is True, not False, the zero value of a Boolean.
    ''' </summary>
    <DefaultValue(True)> Property IsFilteringWhenSelected As Boolean
    <DefaultValue(PanelType.Undefined)> Property ChartSerieType As PanelType
    Property ChartShowOnSecondaryAxis As Boolean

    Property DataInputValuesSql As ISydadexConsulta
    <DefaultValue(ColumnDataInputType.None)> Property DataInputType As ColumnDataInputType

    <DontSerializeDefaultValue> Property IsHierarchyLevel As Boolean

End Interface
