' Reflection helpers that decide whether a property takes part in serialization or columns, and
' that tie a property to a catalog business item. The property's description is used as the lookup
' key into the catalog. That business item's NameWithGuid then becomes the field in a filter
' expression built from the property's current value on an object.
Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports System.Text.Json.Nodes
Imports Sydadex.Sql

Partial Public Module ExtensionesDePropertyInfo

    <Extension> Public Function MaybeSerializable(prop As PropertyInfo) As Boolean
        Dim t = prop.PropertyType
        ' A property needs a getter and no index parameters; any nonzero index-parameter count
        ' counts as True and rejects it.
        If prop.GetGetMethod Is Nothing OrElse prop.GetIndexParameters.Count() Then Return False
        If prop.HasAttribute(Of NoSerialize) Then Return False
        If t.IsCronoSerializable Then Return True
        ' For an interface or abstract type, one concrete type that is CronoSerializable is enough
        ' to accept the property.
        If t.IsInterface Or t.IsAbstract Then Return t.ConcreteTypes.Any(Function(t1) t1.IsCronoSerializable)
        Return False
    End Function

    <Extension> Public Function CreatorClasses(prop As PropertyInfo) As IEnumerable(Of Type)
        Return prop.PropertyType.CreatorClasses
    End Function

    <Extension> Public Function GetDescription(prop As PropertyInfo) As String
        ' Falls back to the property name when there is no DescriptionAttribute or its Description
        ' is null.
        Return (Sydadex.Sql.ExtensionesDeType.GetAttribute(Of DescriptionAttribute)(prop)?.Description).IfIsNull(prop.Name)
    End Function

    <Extension> Public Function GetUnderlyingItem(prop As PropertyInfo, instance As Object) As Object
        Return prop.GetValue(instance)
    End Function

    <Extension> Public Function GetBusinessItem(prop As PropertyInfo, cat As ICatalog) As IBusinessItem
        Dim name = prop.GetDescription
        Return cat.GetBusinessItemByNameOrGuid(name)
    End Function

    <Extension> Public Function GetFilteringExpression(prop As PropertyInfo, obj As Object, cat As ICatalog) As IExpression
        Dim bi = prop.GetBusinessItem(cat)
        Dim field = bi?.NameWithGuid
        Dim value = prop.GetValue(obj)
        ' The missing-business-item check comes first, so even a null value throws when the
        ' property maps to no business item.
        If field Is Nothing Then Throw New NotExpectedException(String.Format(Language.Literals.TheParameterPropertyIsNotAssociatedWithAnyusinesstem, prop.Name))
        If value Is Nothing Or field Is Nothing Then Return Nothing

        Dim s As String
        If Not prop.IsEnumerable Then
            s = $"{field}={CronoSerialize(value)}"
        Else
            Dim values = CType(value, IEnumerable).Cast(Of Object).Select(Function(i) CronoSerialize(i)).ToList
            ' An empty collection gives no filter, a single item gives plain equality, and two or
            ' more give IN; for example, values 1 and 2 give "field IN (1,2)" as joined by
            ' JoinComma.
            If values.Count = 0 Then
                Return Nothing
            ElseIf values.Count = 1 Then
                s = $"{field}={values.Single}"
            Else
                s = $"{field} IN ({values.JoinComma})"
            End If
        End If
        Return s.ToExpression(Nothing)
    End Function

    <Extension> Public Function GetBusinessItemByNameOrGuid(cat As ICatalog, name As String) As IBusinessItem
        If cat Is Nothing Then Return Nothing

        Dim biList As New List(Of IBusinessItem)

        ' The name is split on "|", and its last part is tried as a Guid before its first part is
        ' tried as a name. For "Cliente|abc" the lookup is the Guid "abc" first, then the name
        ' "Cliente". A name without "|" is tried both ways.
        Dim arr = name.Split("|")
        Dim lastarg = arr.Last
        Dim firstarg = arr.First

        If Not lastarg.IsNullOrEmpty Then
            biList.AddRange(cat.AllBusinessItems.Where(Function(obj) obj.Guid = lastarg))
        End If

        If biList.Count = 0 Then
            biList = cat.AllBusinessItems.Where(Function(obj) obj.Name.EsEquivalente(firstarg)).Cast(Of IBusinessItem).ToList
        End If

        ' An ambiguous match, with more than one business item, throws rather than choosing one.
        If biList.Count > 1 Then
            Throw New NotImplementedException
        End If

        Return biList.FirstOrDefault
    End Function

    <Extension> Public Function IsGenericEnumerable(prop As PropertyInfo) As Boolean
        Return prop.PropertyType.IsGenericEnumerableType
    End Function

    <Extension> Public Function IsColumnizable(prop As PropertyInfo) As Boolean
        ' A property marked JsonIgnore is never columnizable, whatever its type.
        If prop.HasAttribute(Of Text.Json.Serialization.JsonIgnoreAttribute) Then Return False
        Return prop.PropertyType.IsColumnizable
    End Function
End Module
