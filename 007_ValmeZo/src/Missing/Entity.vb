Imports Sydadex.Sql

''' <summary>
''' A row of a Database, read into the properties of a class whose interface carries the
''' TableName attribute. State follows DataRowState: Detached until a Database takes it, Added
''' until AcceptChanges stores it, Unchanged when read or stored.
''' </summary>
Public MustInherit Class Entity
    Implements IEntity

    <NoSerialize>
    Public Property Database As Database

    <NoSerialize>
    Public Property State As DataRowState = DataRowState.Detached

    Public ReadOnly Property IsAdded As Boolean
        Get
            Return State = DataRowState.Added
        End Get
    End Property

    ''' <summary>
    ''' The concrete class of the entity (compared with GetType by the callers).
    ''' </summary>
    Public ReadOnly Property EntityType As Type
        Get
            Return Me.GetType
        End Get
    End Property

    Private ReadOnly Property Info As EntityType
        Get
            Return Me.GetType
        End Get
    End Property

    ''' <summary>
    ''' Sets each column property from the row column of the same name; the row stays Unchanged.
    ''' </summary>
    Public Sub LoadData(row As DataRow)
        For Each prop In Info.NonEntityProperties
            If row.Table.Columns.Contains(prop.Name) AndAlso Not row.IsNull(prop.Name) Then
                Me.GetType.GetProperty(prop.Name).SetValue(Me, prop.PropertyType.CreateFrom(row(prop.Name), Nothing))
            End If
        Next
        State = DataRowState.Unchanged
    End Sub

    ''' <summary>
    ''' The entities this one points to through its entity-typed properties.
    ''' </summary>
    Public ReadOnly Property ForeignEntities As IEnumerable(Of Entity)
        Get
            Return Me.GetType.GetProperties.Where(Function(p) p.PropertyType.IsEntityType).
                Select(Function(p) p.GetValue(Me)).OfType(Of Entity).ToList
        End Get
    End Property

    ''' <summary>
    ''' The relation through which entities of type T point to this one.
    ''' </summary>
    Public Function ChildRelation(Of T)() As Relation
        Return ChildRelationOf(GetType(T))
    End Function

    Public Function ChildRelationOf(childType As Type) As Relation
        Return Info.ChildRelations.First(Function(r) r.DeclaringType Is childType OrElse r.DeclaringType.ConcreteType Is childType)
    End Function

    ''' <summary>
    ''' The stored entities that point to this one through the relation, narrowed by filter.
    ''' </summary>
    Public Function DbChildren(relation As Relation, Optional filter As String = Nothing) As IEnumerable(Of Entity)
        Return Database.GetEntitiesOf(relation.DeclaringType.ConcreteType, relation.ForeignKeyFilter(Me, filter))
    End Function

    ''' <summary>
    ''' Stores the pending change of the entity in its Database: the row of an Added entity is
    ''' inserted (its autoincrement key read back), a Modified one updated, a Deleted one removed.
    ''' </summary>
    Public Sub AcceptChanges()
        Select Case State
            Case DataRowState.Added
                Dim auto = Info.AutoIncrementProperty
                If auto Is Nothing Then
                    Database.ExecuteNonQuery(DB.InsertSql(Me))
                Else
                    Dim id = Database.ExecuteNonQueryAndRetriveIdentity(DB.InsertSql(Me))
                    Me.GetType.GetProperty(auto.Name).SetValue(Me, CTypeDynamic(id, auto.PropertyType))
                End If
                Database.AddEntityToDictionary(Info.DbFilter(Info.PrimaryKeyColumns.Select(Function(pk) Me.GetType.GetProperty(pk)?.GetValue(Me))), Me)
            Case DataRowState.Modified
                Database.ExecuteNonQuery(DB.UpdateSql(Me))
            Case DataRowState.Deleted
                Database.ExecuteNonQuery(DB.DeleteSql(Me))
                Database.RemoveEntity(Me)
        End Select
        State = DataRowState.Unchanged
    End Sub

End Class
