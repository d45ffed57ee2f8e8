Imports Sydadex.Sql

''' <summary>
''' Represents a column of the definition of a panel query. It always has one expression to define its value
''' </summary>
<SDL("QUERY COLUMN", Sydadex.Sql.SerializationModes.Detailed)>
<DontSerializeDefaultProperties>
Public Interface IQueryColumn
    Inherits IDisplayColumn
    Property IsKey As Boolean

    ''' <summary>
    ''' Indicates if the alias name of the column has to be automatically
    ''' generated from the expression (e.g. 'ventas')
    ''' </summary>
    <SerializationOrder(2), DefaultValue(True)>
    Property IsAutomaticAlias As Boolean

    ''' <summary>
    ''' The IQuery contract identifies columns by this Expression, so two columns in one query must
    ''' not share one.
    ''' </summary>
    Property Expression As Sql.IExpression

    ''' <summary>
    ''' Contains the predicates of the filter that mut be passed directly to the database
    ''' </summary>
    <DefaultValue(Sydadex.Sql.FilterType.None), DontSerializeDefaultValue>
    Property FilterType As Sql.FilterType

    <DontSerializeEmpty>
    Property Filters As IEnumerable(Of IQueryPredicateBase)

    Property IsCalculated As Boolean
    ''' <summary>
    ''' IsEnabled, IsAutomaticAlias and IsFilteringWhenSelected declare True as their default, while
    ''' the other Booleans declare False or nothing.
    ''' </summary>
    <DefaultValue(True)>
    Property IsEnabled As Boolean
    Property OrderByPosition As Integer

    Property IsDescending As Boolean

    <DefaultValue(CellDoubleClickAction.None), DontSerializeDefaultValue>
    Property CellDoubleClickAction As CellDoubleClickAction

    ''' <summary>
    ''' Indicates if the value of the column has to be displayed as a hyperlink.
    ''' When it is displayed as a hyperlink, the cell will be underlined and the text color will have to change.
    ''' </summary>
    Property ShowHyperlink As Boolean
    <DontSerializeDefaultValue>
    Property WrapText As Boolean
    <DefaultValue(True)>
    Property IsFilteringWhenSelected As Boolean

    Property DataInputValuesSql As Sql.ISydadexConsulta
    ''' <summary>
    ''' Has DefaultValue without DontSerializeDefaultValue, unlike CellDoubleClickAction, so its
    ''' default is not marked for omission.
    ''' </summary>
    <DefaultValue(ColumnDataInputType.None)>
    Property DataInputType As ColumnDataInputType
    <DontSerializeDefaultValue>
    Property IsHierarchyLevel As Boolean

    ''' <summary>
    ''' The declared default is Nothing, so a column without a bundle matches the default.
    ''' </summary>
    <DefaultValue(CType(Nothing, Object)), DontSerializeDefaultValue>
    Property Bundle As BundleColumn


    <DontSerializeDefaultValue>
    Property IsExcelReplicationColumn As Boolean
End Interface
