' Finds single-column indexes by field name and builds the engine action that drops an index.
' IsIndex delegates to GetTableIndexOf. The string DropAction overload converts the table name to
' an identifier and reuses the identifier overload, which picks a constraint drop or a plain index
' drop.
Imports Sydadex.Sql

Public Module ExtensionesDeTableIndex


    <Runtime.CompilerServices.Extension>
    Public Function IsIndex(indexes As IEnumerable(Of TableIndex), fieldName As String) As Boolean
        Return GetTableIndexOf(indexes, fieldName) IsNot Nothing
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function GetTableIndexOf(indexes As IEnumerable(Of TableIndex), fieldName As String) As TableIndex
        ' Only indexes with exactly one column can match, so a composite index never counts even
        ' when it includes the field.
        Return indexes.EmptyIfNull.FirstOrDefault(Function(index) index.ColumnsCount = 1 AndAlso index.Column.EsEquivalente(fieldName))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function DropAction(index As TableIndex, tableName As String) As EngineAction
        Return DropAction(index, tableName.ToIdentifier)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function DropAction(index As TableIndex, tableName As IIdentifier) As EngineAction
        Dim action As EngineAction
        If index.HasConstraint Then
            action = New DropTableConstraintAction(tableName, index)
        Else
            action = New DropTableIndexAction(tableName, index)
        End If
        Return action
    End Function

End Module
