Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDePropertyInfoRelacion

    ''' <summary>
    ''' The columns of the foreign key an entity-typed property stands for: the property's name
    ''' followed by each key column of the referenced entity (as DB.AddForeignKey names them).
    ''' </summary>
    <Extension> Public Function ForeignKeyColumns(prop As PropertyInfo) As IEnumerable(Of String)
        Return DB.PrimaryKeyColumnsOf(prop.PropertyType).Select(Function(k) prop.Name & k).ToList
    End Function

    ''' <summary>
    ''' The filter of the rows of the property's table whose foreign key points at one of the
    ''' entities: each entity's key columns compared with its key values, the entities joined by OR.
    ''' </summary>
    <Extension> Public Function ForeignKeyFilter(prop As PropertyInfo, entities As IEnumerable(Of Entity)) As String
        Dim keys = DB.PrimaryKeyColumnsOf(prop.PropertyType).ToList
        Dim conditions = entities.EmptyIfNull.Select(
            Function(entity) keys.Select(Function(k) $"{(prop.Name & k).EncorchetaSiToca} = {entity.GetType.GetProperty(k).GetValue(entity).SydadexSerialize}").JoinAND).ToList
        If conditions.Count = 0 Then Return "1 = 0"
        If conditions.Count = 1 Then Return conditions.Single
        Return conditions.Select(Function(c) $"({c})").JoinOR
    End Function

End Module
