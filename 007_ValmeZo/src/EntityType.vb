' Builds and caches metadata for an entity type. Converting a Type to EntityType returns one
' shared instance per type. The helpers then turn primary-key values into SQL equality filters and
' look up entities by such a filter.
Imports Sydadex.Sql
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Sydadex.Command

Partial Public Class EntityType
    Private Shared ReadOnly Dic As New System.Collections.Concurrent.ConcurrentDictionary(Of Type, EntityType)

    Private ReadOnly eType As Type
    Private ReadOnly InterfaceType As Type

    Public Sub New(type As Type)
        DatabaseType = Sydadex.Sql.ExtensionesDeType.GetAttribute(Of TableNameAttribute)(type)?.DatabaseType
        Me.eType = type
        InterfaceType = DB.EntityTypeOf(type)
        ' Properties are read from the interface type, not from the concrete type.
        Properties = InterfaceType.GetProperties.ToList()
        DescriptionProperty = ExtensionesDeType.GetPropertyWithAttribute(Of DescriptionEntityAttribute)(Me.InterfaceType)
        ' The result is Nothing when no property has NumerationAttribute, and SingleOrDefault
        ' throws when more than one does.
        CodeProperty = Me.Properties.Where(Function(p) p.HasAttribute(Of NumerationAttribute)).SingleOrDefault
        NonEntityProperties = Properties.Where(Function(p) Not p.PropertyType.IsEntityType).ToList
        Relations = DatabaseType.Relations.Where(Function(r) r.DeclaringType.ConcreteType Is type).ToList
        ChildRelations = DatabaseType.Relations.Where(Function(p) p.PropertyType Is type).ToList
        PrimaryKeyColumns = DB.PrimaryKeyColumnsOf(type).ToList
        AutoIncrementProperty = DB.AutoincrementPropertyOf(type)
    End Sub

    Public Shared Widening Operator CType(t As Type) As EntityType
        ' Under concurrency the factory may run more than once, but only one instance is stored
        ' and returned for each type.
        Return Dic.GetOrAdd(t, Function(a) New EntityType(t))
    End Operator

    Public Function PrimaryKeyValues(row As DataRow) As IEnumerable(Of Object)
        Return Me.PrimaryKeyColumns.Select(Function(pk) row.GetValue(pk)).ToList
    End Function

    Public Function GetEntity(keyFilter As String, database As Database) As Entity
        ' Entities already held in the database's dictionary under this filter are returned
        ' without running a query.
        If database.DicEntities.ContainsKey(keyFilter) Then
            Return database.DicEntities(keyFilter)
        Else
            Return database.GetEntitiesOf(eType, keyFilter).SingleOrDefault
        End If
    End Function

    Public Function DbFilter(row As DataRow, primaryKeyColumnNames As IEnumerable(Of String)) As String
        Return DbFilter(row.GetValues(primaryKeyColumnNames))
    End Function

    Public Function HasNulls(row As DataRow, primaryKeyColumnNames As IEnumerable(Of String)) As Boolean
        For Each value In row.GetValues(primaryKeyColumnNames)
            If value Is Nothing Or value Is DBNull.Value Then Return True
        Next
        Return False
    End Function

    Public Function DbFilter(primaryKeyValues As IEnumerable(Of Object)) As String
        ' Zip pairs the columns with the values by position and stops at the shorter sequence. For
        ' example, key columns Id and Year with values 5 and 7 give two equality conditions joined
        ' with AND.
        Return PrimaryKeyColumns.Zip(primaryKeyValues, Function(col, value) $"{col.EncorchetaSiToca} = {ExtensionesDeObject_Sql.SydadexSerialize(value)}").JoinAND
    End Function

End Class
