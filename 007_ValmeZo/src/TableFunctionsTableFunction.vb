' Lists each named ITableFunction type and whether it has a data property. The same type list also
' feeds TableFunctionPropertiesTableFunction.
Imports Sydadex.Sql

<Name("Crono$TableFunctions")>
Class TableFunctionsTableFunction
    Implements ITableFunction

    Public Sub New()
    End Sub

    Public Function Table(context As ISharedContext) As DataTable Implements ITableFunction.Table
        Dim result As New DataTable()
        result.AddColumn(Of String)("Name")
        result.AddColumn(Of String)("HasDataProperty")

        For Each functionType In TableFunctionTypes()
            result.Rows.Add(functionType.GetName, functionType.HasDataProperty())
        Next

        Return result
    End Function

    Friend Shared Function TableFunctionTypes() As IEnumerable(Of Type)

        Dim collection As IEnumerable(Of Type) = GetType(ITableFunction).ConcreteTypes
        ' Drops concrete types without a name and orders the rest by name. The query is deferred,
        ' so it runs again on each enumeration.
        Dim result As IEnumerable(Of Type) = From t In collection
                                             Where t.GetName IsNot Nothing
                                             Order By t.GetName
        Return result
    End Function

End Class
