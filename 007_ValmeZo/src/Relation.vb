' Treats an entity property as a foreign-key relation. It exposes the property's type and
' declaring type, its foreign-key columns, filters over related entities and the sentence that
' adds the foreign key.
Imports Sydadex.Sql
Imports System.Reflection

''' <summary>
''' Represents a relation in the define of model or database.
''' It's equivalent to a foreign key in the database.
''' </summary>
Public Class Relation
    Private ReadOnly PropertyInfo As PropertyInfo

    Public Sub New(prop As PropertyInfo)
        Me.PropertyInfo = prop
        If prop.PropertyType.IsEntityType Then
            ' For a property whose type is not an entity type, ForeignKeyColumns stays Nothing.
            ForeignKeyColumns = prop.ForeignKeyColumns.ToList
        End If
    End Sub

    Public Shared Widening Operator CType(prop As PropertyInfo) As Relation
        ' Each conversion creates a new Relation; unlike EntityType, nothing is cached.
        Return New Relation(prop)
    End Operator

    Public ReadOnly ForeignKeyColumns As IEnumerable(Of String)

    Public ReadOnly Property PropertyType As Type
        Get
            Return PropertyInfo.PropertyType
        End Get
    End Property

    Public ReadOnly Property PropertyEntityType As EntityType
        Get
            ' The property type is converted implicitly through EntityType's widening operator, so
            ' the cached instance is returned.
            Return PropertyType
        End Get
    End Property

    Public ReadOnly Property DeclaringType As Type
        Get
            Return PropertyInfo.DeclaringType
        End Get
    End Property

    Public Function ForeignKeyFilter(entities As IEnumerable(Of Entity), Optional additionalFilter As String = Nothing) As String
        Dim FKFilter = PropertyInfo.ForeignKeyFilter(entities)
        ' SkipNulls drops a missing additionalFilter, so the result is then the foreign-key filter
        ' alone.
        Return {FKFilter, additionalFilter}.SkipNulls.JoinAND
    End Function

    Public Function ForeignKeyFilter(entity As Entity, Optional additionalFilter As String = Nothing) As String
        Return ForeignKeyFilter({entity}, additionalFilter)
    End Function

    Public Sub SetValue(obj As Entity, value As Entity)
        PropertyInfo.SetValue(obj, value)
    End Sub

    Public ReadOnly Property AddForeignKeySentence As String
        Get
            Return DB.AddForeignKey(PropertyInfo)
        End Get
    End Property

End Class
