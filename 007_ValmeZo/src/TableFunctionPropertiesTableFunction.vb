' Lists every serializable property of each named table function type, one row per property, with
' its name and readable type name.
Imports Sydadex.Sql

<Name("Crono$TableFunctionProperties")>
Class TableFunctionPropertiesTableFunction
    Implements ITableFunction

    Public Sub New()
    End Sub

    Public Function Table(context As ISharedContext) As DataTable Implements ITableFunction.Table
        Dim result As New DataTable()
        result.AddColumns("Name varchar(100);PropertyName varchar(100);PropertyType varchar(100)")

        ' Types arrive sorted by name from TableFunctionsTableFunction, so the rows of each
        ' function stay together.
        For Each functionType In TableFunctionsTableFunction.TableFunctionTypes()
            For Each prop In functionType.GetSerializableProperties
                result.Rows.Add(functionType.GetName, prop.Name, prop.PropertyType.HumanName())
            Next
        Next

        Return result
    End Function
End Class
