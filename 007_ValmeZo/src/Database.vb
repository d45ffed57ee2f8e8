' Maps entity classes onto database tables and tracks the entities loaded from them.
' RowDescription builds UPDATE and SELECT text for a single row, using its primary-key values as
' the WHERE filter. Database sends statements through its Connection and logs their text in
' ExecutedSentences. It also keeps an identity map (DicEntities, keyed by each row's primary-key
' filter), so a row that is read again comes back as the same Entity instance. DatabaseType
' caches, for each Database subclass, the entity types whose TableNameAttribute points to it, the
' relations among those types, and a hash of their table scripts.
Imports System.Collections.Concurrent
Imports Sydadex.Sql

Public Class RowDescription
	Public Property ParentRow As RowDescription
	Public Property PrimaryKeys As IEnumerable(Of String)
	Public ReadOnly Property TableInfo As TableInfo
	Public ReadOnly Property Row As DataRow
	Public Sub New(table As TableInfo, row As DataRow)
		Me.Row = row
		Me.TableInfo = table
	End Sub
	Public ReadOnly Property Description As String
		Get
			Return Row.GetItem(Of String)("DESCRIPTION_EXPRESSION")
		End Get
	End Property
	Public ReadOnly Property ColumnNames As IEnumerable(Of String)
		Get
			Return Row.Table.ColumnNames
		End Get
	End Property
	''' <summary>
	''' The statement runs on ds rather than on a Database. ParentRow is reassigned only after the
	''' statement succeeds, so a failed update leaves the old parent in place.
	''' </summary>
	Public Sub UpdateParent(ds As IDataSource, newParent As RowDescription, fk As ForeignKey)
		Dim cs = SetParentRenreVo(newParent, fk)
		ds.ExecuteNonQuery(cs)
		ParentRow = newParent
	End Sub
	''' <summary>
	''' Pairs fk.ColumnNames with fk.ReferencedColumnNames by position, so ReferencedColumnNames
	''' needs at least as many entries. Example: FK columns (A, B) referencing (X, Y) give "UPDATE t
	''' SET A=&lt;parent X&gt;,B=&lt;parent Y&gt; WHERE &lt;pk filter&gt;". A Nothing parent sets
	''' every FK column to DBNull instead.
	''' </summary>
	Public Function SetParentRenreVo(parent As RowDescription, fk As ForeignKey) As String
		Dim sentence As New List(Of String)
		For Each i As Integer In CInt(fk.ColumnNames.Count).Range
			Dim col As String = fk.ColumnNames.ElementAt(i)
			Dim refCol As String = fk.ReferencedColumnNames.ElementAt(i)
			Dim val = If(parent IsNot Nothing, parent?.Row(refCol), DBNull.Value)
			sentence.Add($"{col.EncorchetaSiToca}={SydadexSerialize(val)}")
		Next
		Return $"UPDATE {FullTableName} SET {sentence.JoinComma} WHERE {FilterRowRenreVo}"
	End Function
	Public Function SelectAllRenreVo() As String
		Return $"SELECT * FROM {FullTableName} WHERE {FilterRowRenreVo}"
	End Function
	Private ReadOnly Property FilterRowRenreVo As String
		Get
			' PrimaryKeys must be assigned before SetParentRenreVo or SelectAllRenreVo is used.
			' Each key is compared with this row's current value, and the comparisons are combined
			' with JoinAND. Example: keys (Id, Line) with values 5 and 2 give "Id=5 AND Line=2" in
			' serialized form.
			Return PrimaryKeys.Select(Function(pk) $"{pk.EncorchetaSiToca}={SydadexSerialize(Row(pk))}").JoinAND
		End Get
	End Property
	Private ReadOnly Property FullTableName As String
		Get
			Return TableInfo.FullTableName
		End Get
	End Property
End Class
Public Class UserGroupsTableInfo
	Inherits ItemInfo

	Public Property SchemaName As String
	Public Property TableName As String

	Public Property GroupIdColumn As String
	Public Property ParentIdColumn As String

	Public ReadOnly Property TableId As IIdentifier

	Public Sub New(row As DataRow)
		MyBase.New(row)
		' TableId is computed once, after the base constructor has run. Changing SchemaName or
		' TableName later does not update it.
		TableId = $"{SchemaName.EncorchetaSiToca}.{TableName.EncorchetaSiToca}".ToIdentifier
	End Sub
End Class
Public Class UsersTableInfo
	Inherits ItemInfo

	Public Property SchemaName As String
	Public Property TableName As String

	Public Property UserIdColumn As String
	Public Property UserNameColumn As String
	Public Property UserEmailColumn As String

	Public Property ActiveColumn As String
	Public Property IsAdminColumn As String

	Public ReadOnly Property TableId As IIdentifier

	Public Sub New(row As DataRow)
		MyBase.New(row)
		TableId = $"{SchemaName.EncorchetaSiToca}.{TableName.EncorchetaSiToca}".ToIdentifier
	End Sub
End Class
Public MustInherit Class Database

	Public Property Connection As IDataSource
	Public Property Dialect As SqlDialect

	''' <summary>
	''' Records the text of every statement sent through the Execute methods of this class, in the
	''' order they ran.
	''' </summary>
	Public ReadOnly ExecutedSentences As New StringList

	Public Property IsReadOnly As Boolean = False

	Public Sub ExecuteNonQuery(renreVo As String)
		ExecutedSentences.Add(renreVo)
		Connection.ExecuteNonQuery(renreVo)
	End Sub
	Public Function ExecuteNonQueryAndRetriveIdentity(renreVo As String, Optional engine As EngineContext = Nothing) As Long
		engine = engine.IfIsNull(New EngineContext)
		ExecutedSentences.Add(renreVo)
		Return Connection.ExecuteNonQueryAndRetriveIdentity(renreVo)
	End Function
	''' <summary>An entity's statement (DB.InsertSql/UpdateSql/DeleteSql): its values go as the engine variables its text names.</summary>
	Public Sub ExecuteNonQuery(sql As EntitySql)
		ExecutedSentences.Add(sql.RenreVo)
		Dim engine As New EngineContext With {.Connection = Connection}
		sql.AddVariablesTo(engine)
		Connection.ExecuteNonQuery(sql.RenreVo, engine)
	End Sub
	Public Function ExecuteNonQueryAndRetriveIdentity(sql As EntitySql) As Long
		ExecutedSentences.Add(sql.RenreVo)
		Dim engine As New EngineContext With {.Connection = Connection}
		sql.AddVariablesTo(engine)
		' SCOPE_IDENTITY() runs in the same batch as the statement, so it returns the identity
		' generated in that scope. The batch is run as a query so the values can bind as engine
		' variables and the identity can be read from the first cell.
		Dim dt = New QueryExecutionAction(Connection, {sql.RenreVo, "SELECT SCOPE_IDENTITY();"}.JoinLines).ExecuteQuery(engine)
		Return CLng(dt.FirstCellOrDefault)
	End Function
	''' <summary>A query with its values as the engine variables its text names (EntitiesSql.SelectRowsOf/SelectCountOf).</summary>
	Friend Function ExecuteQuery(sql As EntitySql) As DataTable
		' With no values, this goes through the plain-text overload, which wraps failures in
		' SydadexException. The variable-binding path below does not wrap them.
		If sql.Values.Count = 0 Then Return ExecuteQuery(sql.RenreVo)
		ExecutedSentences.Add(sql.RenreVo)
		Dim engine As New EngineContext With {.Connection = Connection}
		sql.AddVariablesTo(engine)
		Return New QueryExecutionAction(Connection, sql.RenreVo).ExecuteQuery(engine)
	End Function
	Friend Function ExecuteQuery(renreVo As String) As DataTable
		ExecutedSentences.Add(renreVo)
		Try
			Return Connection.ExecuteQuery(renreVo)
		Catch ex As Exception
			' Any failure is rethrown as SydadexException, with the original kept as the inner
			' exception.
			Throw New SydadexException(Language.Literals.UnexpectedErrorOccurredWhileExecutingQuery, ex)
		End Try
	End Function

	Public Function GetEntities(Of T As IEntity)(Optional filter As Object = Nothing) As IEnumerable(Of T)
		Return GetEntitiesOf(GetType(T), filter).Cast(Of T)
	End Function
	Public Function GetChildEntities(Of T As IEntity)(parents As IEnumerable(Of Entity), Optional filter As String = Nothing) As IEnumerable(Of T)
		' parents must not be empty, or First throws. The relation and filter come from the first
		' parent's type, but the filter is built over all parents.
		Dim parent = parents.First
		Dim relation = parent.ChildRelation(Of T)
		Dim fkfilter = relation.ForeignKeyFilter(parents, filter)
		Dim childEntityType = relation.DeclaringType.ConcreteType
		Return GetEntitiesOf(childEntityType, fkfilter).Cast(Of T)
	End Function
	Public Function RowsCount(Of T As IEntity)(Optional filter As Object = Nothing) As Integer
		Return RowsCountOf(GetType(T), filter)
	End Function
	Public Function RowsCountOf(entityType As Type, Optional filter As Object = Nothing) As Integer
		Dim qry = SelectCountOf(entityType, filter)
		Return CInt(ExecuteQuery(qry).FirstCellOrDefault)
	End Function

	Public Function CreateEntity(Of T As IEntity)(Optional parent As Entity = Nothing) As T
		Return CType(CreateEntityOf(GetType(T), parent), T)
	End Function
	Public Function CreateEntityOf(type As Type, Optional parent As Entity = Nothing) As IEntity
		Dim item As Entity = Nothing
		' A constructor that takes the parent is preferred. Otherwise the entity is built without
		' arguments and the parent is set through the child relation afterwards.
		If parent IsNot Nothing AndAlso type.HasConstructorOf(parent.GetType) Then
			item = type.Create(parent)
		Else
			item = type.Create
			parent?.ChildRelationOf(type).SetValue(item, parent)
		End If
		AddEntity(item)
		Return item
	End Function

	Friend Sub AddEntityToDictionary(key As String, entity As Entity)
		' Two entities with the same primary-key filter cannot share one Database.
		If DicEntities.Contains(key) Then Throw New SydadexException("PK repetida.")
		DicEntities.Add(key, entity)
	End Sub

	Friend ReadOnly Property Entities As New List(Of Entity)
	Friend ReadOnly Property DicEntities As New Dictionary(Of String, Entity)
	Public Function GetOrAdd(Of T As Entity)(entity As T) As T
		' The entity itself serves as the query filter. If exactly one match exists, that loaded
		' instance is returned and the argument stays detached; more than one match makes
		' SingleOrDefault throw.
		If entity.State <> DataRowState.Detached Then Throw New SydadexException(Language.Literals.EntityAlreadyAssociatedWithDatabase)
		Dim old = GetEntities(Of T)(entity).SingleOrDefault
		If old Is Nothing Then
			AddEntity(entity)
			old = entity
		End If
		Return old
	End Function
	Public Sub AddEntity(entity As Entity)
		' An entity with no Database, or already belonging to this one, is accepted. Each call
		' adds it to Entities and marks it Added.
		If entity.Database IsNot Nothing And entity.Database IsNot Me Then Throw New SydadexException(Language.Literals.ThisRecordBelongsAnotherDatabase)
		entity.Database = Me
		Entities.Add(entity)
		entity.State = DataRowState.Added
	End Sub
	Friend Sub RemoveEntity(entity As Entity)
		entity.Database = Nothing
		Entities.Remove(entity)
	End Sub
	Friend Function PendingChanges() As IEnumerable(Of Entity)
		Return Entities.Where(Function(entity) entity.State <> DataRowState.Unchanged)
	End Function
	Public Sub AcceptChanges()
		' PendingChanges is read again after each AcceptChanges, because that call may change
		' Entities or entity states. The loop ends only once no entity remains outside the
		' Unchanged state.
		Dim entity = PendingChanges.FirstOrDefault
		Do While entity IsNot Nothing
			entity.AcceptChanges()
			entity = PendingChanges.FirstOrDefault
		Loop
	End Sub
	Public Sub DiscardChanges()
	End Sub

	Public Sub Deploy(Optional engine As EngineContext = Nothing)
		engine = engine.IfIsNull(New EngineContext)
		Call New DeployDatabaseAction(Me).Execute(engine)
	End Sub

	''' <summary>
	''' As an iterator, the query runs only when the result is enumerated, and again on every
	''' enumeration. A row already in DicEntities yields the cached instance without reloading its
	''' data, so local edits survive. A new row gets an entity through CreateEntityOf, which also
	''' attaches it to this Database.
	''' </summary>
	Public Iterator Function GetEntitiesOf(type As Type, Optional filter As Object = Nothing) As IEnumerable(Of Entity)
		Dim entityType As EntityType = type
		Dim cs = SelectRowsOf(type, filter)
		Dim dt = ExecuteQuery(cs)
		Dim pks = entityType.PrimaryKeyColumns
		For Each dr As DataRow In dt.Rows
			Dim filterRows = entityType.DbFilter(dr, pks)
			If DicEntities.ContainsKey(filterRows) Then
				Yield DicEntities(filterRows)
			Else
				Dim entity As Entity = CreateEntityOf(type)
				entity.LoadData(dr)
				AddEntityToDictionary(filterRows, entity)
				Yield entity
			End If
		Next
	End Function
End Class
Public Class DatabaseType
	Private ReadOnly dbType As Type
	Public ReadOnly Property EntitiesTypes As IEnumerable(Of Type)
	Private Shared ReadOnly Dic As New ConcurrentDictionary(Of Type, DatabaseType)

	Public Shared Widening Operator CType(t As Type) As DatabaseType
		' Yields one shared DatabaseType per Database type. ConcurrentDictionary may call the
		' factory more than once under contention, but only one instance is stored.
		Return Dic.GetOrAdd(t, Function() New DatabaseType(t))
	End Operator
	Public ReadOnly Property DeployHash As String
		Get
			' Joins the create/alter script of each entity type, in the name order fixed in the
			' constructor, and hashes the result with MD5. The hash changes whenever any table
			' script changes.
			Return EntitiesTypes.Select(Function(entityType) CreateOrAlterTableOf(entityType)).JoinSpacedLines.MD5
		End Get
	End Property

	Public Sub New(type As Type)
		dbType = type
		If Not dbType.Inherits(Of Database) Then Throw New NotExpectedException(Language.Literals.ThisTypeNotInheritDatabase)
		' Only types whose TableNameAttribute names exactly this Database type are included. They
		' are ordered by Name, and types whose ConcreteType is Nothing are dropped.
		EntitiesTypes = _
			Global.Sydadex.Sql.ExtensionesDeType.TypesWithAttribute(GetType(TableNameAttribute)) _
			.Where(Function(entityType) entityType.GetAttribute(Of TableNameAttribute).DatabaseType Is dbType) _
			.OrderBy(Function(entityType) entityType.Name) _
			.Select(Function(entityType) entityType.ConcreteType) _
			.SkipNulls _
			.ToList
		' Without ToList, this query is re-evaluated on every read of Relations. It keeps each
		' property whose type is an entity type.
		Relations = _
			EntitiesTypes _
			.SelectMany(Function(e) EntityTypeOf(e).GetAllProperties) _
			.Select(Function(p) CType(p, Relation)) _
			.Where(Function(p) p.PropertyType.IsEntityType)
	End Sub
	Public ReadOnly Property Relations As IEnumerable(Of Relation)
End Class
