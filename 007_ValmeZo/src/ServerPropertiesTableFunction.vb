' Returns one row per ServerProperty enum value, giving its name and its SERVERPROPERTY result as
' varchar(255). It gets them by building and running a query over a column of serialized names.
Imports Sydadex.Sql

<Name("Crono$ServerProperties")>
Public Class ServerPropertiesTableFunction
    Implements ITableFunction

    Public Sub New()
    End Sub

    Public Const PropertyColumnName = "PropertyName"
    Public Const ValueColumnName = "Value"

    Public Function Table(engine As ISharedContext) As DataTable Implements ITableFunction.Table
        Dim name = "name"
        Dim selectServerProperties = (From p As ServerProperty In GetEnumValues(Of ServerProperty)()
                                      Select p, value = $"{CronoSerialize(p.ToString)} {name}").
                                        Select(Function(a) a.value)

        ' The inner list holds each serialized name followed by the alias name, joined with
        ' commas.
        Dim query = $"SELECT {name} {PropertyColumnName},SERVERPROPERTY({name}) [{ValueColumnName}] varchar(255) FROM COLUMN ({selectServerProperties.JoinComma})"
        Return query.ExecuteQuery(engine)
    End Function

End Class
