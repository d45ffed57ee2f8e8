Imports System.Reflection

''' <summary>A property that is (part of) the primary key of an entity's table.</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class PrimaryKeyAttribute : Inherits Attribute
    Public ReadOnly Property Type As PkType
    ''' <summary>The place of the property in a key of several columns.</summary>
    Public ReadOnly Property Order As Integer
    Public Sub New(Optional type As PkType = PkType.None, Optional order As Integer = 0)
        Me.Type = type
        Me.Order = order
    End Sub
End Class

''' <summary>
''' The table shape of the entity types (classes or interfaces marked with TableNameAttribute):
''' their type, their primary key and the filter that finds one row by its key.
''' </summary>
Partial Public Module DB

    ''' <summary>The type that declares the entity's table: the nearest of the type, its bases and interfaces with TableNameAttribute.</summary>
    Public Function EntityTypeOf(type As Type) As Type
        Return type.InheritorsSequence.FirstOrDefault(Function(t) t.HasNotInheritedAttribute(Of TableNameAttribute))
    End Function

    Private Function PrimaryKeyProperties(type As Type) As IEnumerable(Of PropertyInfo)
        Dim entityType = If(EntityTypeOf(type), type)
        Return entityType.GetAllProperties.Where(Function(p) p.HasAttribute(Of PrimaryKeyAttribute)).OrderBy(Function(p) p.GetAttribute(Of PrimaryKeyAttribute).Order).ToList
    End Function

    ''' <summary>The names of the primary key properties, in their order.</summary>
    Public Function PrimaryKeyColumnsOf(type As Type) As IEnumerable(Of String)
        Return PrimaryKeyProperties(type).Select(Function(p) p.Name).ToList
    End Function

    ''' <summary>The key property whose value the database gives (identity), or Nothing.</summary>
    Public Function AutoincrementPropertyOf(type As Type) As PropertyInfo
        Return PrimaryKeyProperties(type).FirstOrDefault(Function(p) p.GetAttribute(Of PrimaryKeyAttribute).Type.IsIn(PkType.AutoIncrement, PkType.Identity, PkType.IdentityIdentifier))
    End Function

    ''' <summary>
    ''' The DataTable filter of the row with these key values (in the order of the key columns):
    ''' [Id] = 5 AND [Code] = 'a''b'.
    ''' </summary>
    Public Function FilterOf(entityType As Type, pk As Object()) As String
        Dim columns = PrimaryKeyColumnsOf(entityType).ToList
        If columns.Count <> pk.Length Then Throw New CronoException($"El tipo {entityType} tiene {columns.Count} columnas de clave y se han dado {pk.Length} valores.")
        Return columns.Select(Function(c, i) $"[{c.Replace("]", "\]")}] = {FilterLiteral(pk(i))}").JoinAND
    End Function

    Private Function FilterLiteral(value As Object) As String
        If value Is Nothing OrElse value Is DBNull.Value Then Return "NULL"
        If TypeOf value Is Date Then Return "#" & CDate(value).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
        If TypeOf value Is Boolean Then Return If(CBool(value), "true", "false")
        If value.GetType.IsNumericType Then Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        Return value.ToString.EntrecomillaSimple
    End Function

End Module
