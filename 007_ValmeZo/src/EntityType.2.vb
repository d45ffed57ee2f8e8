' Per-type entity metadata. Each field is ReadOnly and is assigned once by the EntityType
' constructor from the entity's interface, its attributes and its database's relations.
Imports Sydadex.Sql
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Reflection
Imports System.Runtime.CompilerServices

Partial Public Class EntityType
    Public ReadOnly Properties As IEnumerable(Of PropertyInfo)
    Public ReadOnly DescriptionProperty As PropertyInfo
    Public ReadOnly CodeProperty As PropertyInfo
    ''' <summary>
    ''' These are the relations this type declares, while ChildRelations holds relations whose
    ''' property type is this type.
    ''' </summary>
    Public ReadOnly Relations As IEnumerable(Of Relation)
    Public ReadOnly ChildRelations As IEnumerable(Of Relation)
    Public ReadOnly NonEntityProperties As IEnumerable(Of PropertyInfo)
    Public ReadOnly PrimaryKeyColumns As IEnumerable(Of String)
    Public ReadOnly AutoIncrementProperty As PropertyInfo
    Public ReadOnly DatabaseType As DatabaseType
End Class
