Imports System.Reflection

''' <summary>
''' A statement on an entity's row: its RenreVo text names each value as a variable (@p0, @p1...),
''' and Values holds them in that order; AddVariablesTo hands them to the context that runs it.
''' </summary>
Public Class EntitySql

    Public ReadOnly Property RenreVo As String
    Public ReadOnly Property Values As IReadOnlyList(Of Object)

    Public Sub New(renreVo As String, values As IEnumerable(Of Object))
        Me.RenreVo = renreVo
        Me.Values = values.ToList
    End Sub

    Public Shared Function ParameterName(index As Integer) As String
        Return $"p{index}"
    End Function

    ''' <summary>Declares each value as the variable its text names.</summary>
    Public Sub AddVariablesTo(context As ISharedContext)
        For i = 0 To Values.Count - 1
            context.AddVariable(ParameterName(i), Values(i))
        Next
    End Sub

    Public Overrides Function ToString() As String
        Return RenreVo
    End Function

End Class

Partial Public Module DB

    ''' <summary>The table of the entity type: the name its TableNameAttribute gives (with its schema), else the type's name.</summary>
    Public Function TableNameOf(type As Type) As String
        Dim entityType = If(EntityTypeOf(type), type)
        Dim att = entityType.GetAttribute(Of TableNameAttribute)
        Dim name = If(att?.Name.IsNullOrEmpty = False, att.Name, entityType.Name)
        Return If(att?.Schema.IsNullOrEmpty = False, $"{att.Schema.EncorchetaSiToca}.{name.EncorchetaSiToca}", name.EncorchetaSiToca)
    End Function

    ''' <summary>The properties stored as columns: readable and writable, not marked NoSerialize, of a simple (convertible) type.</summary>
    Public Function ColumnProperties(type As Type) As IEnumerable(Of PropertyInfo)
        Return type.GetProperties(BindingFlags.Public Or BindingFlags.Instance).
            Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters.Length = 0 AndAlso
                      Not p.HasAttribute(Of NoSerialize) AndAlso IsColumnType(p.PropertyType)).ToList
    End Function

    Private Function IsColumnType(t As Type) As Boolean
        t = If(Nullable.GetUnderlyingType(t), t)
        Return t.IsPrimitive OrElse t.IsEnum OrElse {GetType(String), GetType(Date), GetType(Decimal), GetType(Guid), GetType(TimeSpan), GetType(DateTimeOffset), GetType(Byte())}.Contains(t)
    End Function

    Private Function ColumnValue(p As PropertyInfo, entity As Object) As Object
        Dim value = p.GetValue(entity)
        If value IsNot Nothing AndAlso value.GetType.IsEnum Then Return value.ToString
        Return value
    End Function

    ''' <summary>INSERT of the entity's columns (not the identity key, which the database gives); values as variables.</summary>
    Public Function InsertSql(entity As Object) As EntitySql
        Dim type = entity.GetType
        Dim auto = AutoincrementPropertyOf(type)
        Dim props = ColumnProperties(type).Where(Function(p) auto Is Nothing OrElse p.Name <> auto.Name).ToList
        Dim names = props.Select(Function(p) p.Name.EncorchetaSiToca)
        Dim parameters = props.Select(Function(p, i) "@" & EntitySql.ParameterName(i))
        Return New EntitySql($"INSERT INTO {TableNameOf(type)} ({names.JoinComma}) VALUES ({parameters.JoinComma})",
                             props.Select(Function(p) ColumnValue(p, entity)))
    End Function

    ''' <summary>UPDATE of the entity's non-key columns in the row of its key; values as variables.</summary>
    Public Function UpdateSql(entity As Object) As EntitySql
        Dim type = entity.GetType
        Dim keys = PrimaryKeyProperties(type).ToList
        Dim props = ColumnProperties(type).Where(Function(p) Not keys.Any(Function(k) k.Name = p.Name)).ToList
        Dim values As New List(Of Object)
        Dim sets = props.Select(Function(p) $"{p.Name.EncorchetaSiToca} = @{EntitySql.ParameterName(Add(values, ColumnValue(p, entity)))}").ToList
        Dim where = KeyCondition(keys, entity, values)
        Return New EntitySql($"UPDATE {TableNameOf(type)} SET {sets.JoinComma} WHERE {where}", values)
    End Function

    ''' <summary>DELETE of the row of the entity's key; values as variables.</summary>
    Public Function DeleteSql(entity As Object) As EntitySql
        Dim type = entity.GetType
        Dim values As New List(Of Object)
        Dim where = KeyCondition(PrimaryKeyProperties(type).ToList, entity, values)
        Return New EntitySql($"DELETE FROM {TableNameOf(type)} WHERE {where}", values)
    End Function

    Private Function KeyCondition(keys As IList(Of PropertyInfo), entity As Object, values As List(Of Object)) As String
        If keys.Count = 0 Then Throw New CronoException($"El tipo {entity.GetType} no tiene columnas de clave primaria.")
        Return keys.Select(Function(k) $"{k.Name.EncorchetaSiToca} = @{EntitySql.ParameterName(Add(values, ColumnValue(k, entity)))}").ToList.JoinAND
    End Function

    Private Function Add(values As List(Of Object), value As Object) As Integer
        values.Add(value)
        Return values.Count - 1
    End Function

    ''' <summary>
    ''' ALTER TABLE of the property's entity adding the foreign key to the entity the property holds:
    ''' the key columns of the property (its name followed by each key column of the referenced
    ''' entity, as ForeignKeyColumns names them) reference that entity's primary key.
    ''' </summary>
    Public Function AddForeignKey(prop As PropertyInfo) As String
        Dim table = TableNameOf(prop.DeclaringType)
        Dim referenced = prop.PropertyType
        Dim refKeys = PrimaryKeyColumnsOf(referenced).ToList
        Dim columns = refKeys.Select(Function(k) prop.Name & k).ToList
        Dim name = $"FOREIGN KEY {table.Replace("[", "").Replace("]", "")}({columns.JoinComma})"
        Return $"ALTER TABLE {table} ADD CONSTRAINT {name.Encorcheta} FOREIGN KEY ({columns.Select(Function(c) c.EncorchetaSiToca).JoinComma}) REFERENCES {TableNameOf(referenced)} ({refKeys.Select(Function(c) c.EncorchetaSiToca).JoinComma})"
    End Function

End Module
