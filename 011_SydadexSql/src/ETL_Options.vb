' Models the option clauses of an ETL statement and the source it reads from, each as a script
' node whose Code renders text for a given Config. EtlOptionsClause holds a partition filter, an
' optional WHEN MATCHED predicate and four setting clauses (always, on update, on insert, on
' missing), and joins the rendered pieces that are present, one per line. A setting clause is a
' list of column assignments, and the update and insert assignment sets are each built by merging
' the always clause with the specific one. Source describes where rows come from: a table, a table
' with a column list and filter, or a union query, optionally materialized. It also supplies the
' key columns and an alias.
Imports System.Text

Friend Class AdvancedEtlOption
	Inherits ScriptNode

	Public Property IsDelete As Boolean = False

	Public Property PredicateList As PredicateList

	Public Sub New(predicate As PredicateList, isDelete As Boolean)
		PredicateList = predicate
		Me.IsDelete = isDelete
	End Sub

	''' <summary>
	''' With config.IsSql only the predicate text is returned, passed through TrimCrLf. Otherwise it
	''' is wrapped as a WHEN MATCHED AND clause whose action is DELETE when IsDelete is set and
	''' UPDATE when it is not; for example, predicate "a&gt;1" with IsDelete gives "WHEN MATCHED AND
	''' a&gt;1 THEN DELETE".
	''' </summary>
	Friend Overrides Function Code(config As Config) As SqlString

		If config.IsSql Then
			Return PredicateList.Code(config).TrimCrLf
		Else
			If IsDelete Then
				Return $"WHEN MATCHED AND {PredicateList.Code(config)} THEN DELETE"
			Else
				Return $"WHEN MATCHED AND {PredicateList.Code(config)} THEN UPDATE"
			End If
		End If
	End Function
End Class

'''<summary>
'''Contiene información sobre ETL , etc
'''</summary>
Friend Class EtlOptionsClause
	Inherits ScriptNode

	Public Property PartitionClause As PartitionClause

	''' <summary>
	''' Set only in the constructors; its assignments are merged into both SettingsUpdate and
	''' SettingsInsert.
	''' </summary>
	Private ReadOnly SettingAlwaysClause As SettingClause

	Public Property SettingUpdateClause As SettingClause

	Public Property SettingInsertClause As SettingClause

	Public Property MissingClause As SettingClause

	Public Property AdvancedEtlOption As AdvancedEtlOption

	Public Property IdentityColumn As OptionalIdentity

	''' <summary>
	''' Creates empty clauses of every type and a partition clause with no predicate, so Code can
	''' test ConSetting and ConParticion without meeting Nothing.
	''' </summary>
	Public Sub New()
		SettingAlwaysClause = New SettingClause(SettingType.[Always])
		SettingUpdateClause = New SettingClause(SettingType.[OnUpdate])
		MissingClause = New SettingClause(SettingType.[OnMissing])
		SettingInsertClause = New SettingClause(SettingType.[OnInsert])
		PartitionClause = New PartitionClause()
	End Sub

	''' <summary>
	''' The flags default to True; Code writes NO_AUDIT or NO_BK only when the matching flag is
	''' False, and AddAlter is not rendered here at all.
	''' </summary>
	Public Property AddAlter As Boolean = True
	Public Property AddAudit As Boolean = True
	Public Property AddBk As Boolean = True

	Public Sub New(ByVal identityColumn As OptionalIdentity, ByVal partition As PartitionClause, alter As Boolean, audit As Boolean, bk As Boolean)
		Me.New()
		PartitionClause = partition
		Me.IdentityColumn = identityColumn
		Me.AddAlter = alter
		Me.AddAudit = audit
		Me.AddBk = bk
	End Sub

	''' <summary>
	''' This overload does not chain to the parameterless one, so IdentityColumn stays Nothing.
	''' Because Code reads every clause argument, none of them may be Nothing.
	''' </summary>
	Public Sub New(ByVal partition As PartitionClause, ByVal advanced As AdvancedEtlOption, ByVal settingAlways As SettingClause, ByVal settingUpdate As SettingClause, ByVal settingInsert As SettingClause, ByVal missingclause As SettingClause, alter As Boolean, audit As Boolean, bk As Boolean)
		PartitionClause = partition
		AdvancedEtlOption = advanced
		SettingAlwaysClause = settingAlways
		SettingUpdateClause = settingUpdate
		SettingInsertClause = settingInsert
		Me.MissingClause = missingclause
		Me.AddAlter = alter
		Me.AddAudit = audit
		Me.AddBk = bk
	End Sub

	''' <summary>
	''' Output order is partition, NO_AUDIT, NO_BK, matched option, always, update, insert, missing.
	''' The missing clause is also written when it has no assignments but Delete is set, because its
	''' DELETE form needs no SET list.
	''' </summary>
	Friend Overrides Function Code(config As Config) As SqlString
		Dim Sql As New StringBuilder()
		If PartitionClause.ConParticion Then
			Sql.AppendLine(PartitionClause.Code(config))
		End If
		If Not AddAudit Then
			Sql.AppendLine("NO_AUDIT")
		End If
		If Not AddBk Then
			Sql.AppendLine("NO_BK")
		End If
		If AdvancedEtlOption IsNot Nothing Then
			Sql.AppendLine(AdvancedEtlOption.Code(config))
		End If
		If SettingAlwaysClause.ConSetting Then
			Sql.AppendLine(SettingAlwaysClause.Code(config))
		End If
		If SettingUpdateClause.ConSetting Then
			Sql.AppendLine(SettingUpdateClause.Code(config))
		End If
		If SettingInsertClause.ConSetting Then
			Sql.AppendLine(SettingInsertClause.Code(config))
		End If
		If MissingClause.ConSetting Or MissingClause.Delete Then
			Sql.AppendLine(MissingClause.Code(config))
		End If
		Return Sql.ToString()
	End Function


	''' <summary>
	''' Enumerable.Union drops items that are equal under the item type's default equality, and the
	''' always-clause items come first.
	''' </summary>
	Public Function SettingsUpdate() As IEnumerable(Of ColumnAssigmentItem)
		Return SettingAlwaysClause.Asignaciones().Union(SettingUpdateClause.Asignaciones())
	End Function

	Public Function SettingsInsert() As IEnumerable(Of ColumnAssigmentItem)
		Return SettingAlwaysClause.Asignaciones().Union(SettingInsertClause.Asignaciones())
	End Function

	Public Function SettingsMissing() As IEnumerable(Of ColumnAssigmentItem)
		Return MissingClause.Asignaciones()
	End Function
End Class

Friend Class PartitionClause
	Inherits ScriptNode

	Public Property PredicateList As PredicateList

	Friend EtlStatement As EtlStatement

	''' <summary>
	''' False after the parameterless constructor, which leaves the predicate list unset.
	''' </summary>
	Public Function ConParticion() As Boolean
		Return Not PredicateList Is Nothing
	End Function

	Public Sub New()
	End Sub


	Public Sub New(predicate As PredicateList)
		PredicateList = predicate
	End Sub

	''' <summary>
	''' OR-joined filters are parenthesized so they stay one group inside a larger condition; "a=1
	''' OR b=2" becomes "(a=1 OR b=2)", while AND-joined text is returned unchanged.
	''' </summary>
	Public Function FiltroSql() As String
		Dim txt = PredicateList.SQL
		If PredicateList.TipoUnion = TiposUnionFiltros.OR Then
			txt = $"({txt})"
		End If
		Return txt
	End Function

	''' <summary>
	''' An explicitly assigned statement wins; otherwise the nearest EtlStatement ancestor is
	''' searched for, and TargetTable yields Nothing when neither is found.
	''' </summary>
	Public Function EtlEfectivo() As EtlStatement
		If EtlStatement IsNot Nothing Then
			Return EtlStatement
		Else
			Return AscendienteTipo(Of EtlStatement)()
		End If
	End Function

	Public ReadOnly Property TargetTable As String
		Get
			Return EtlEfectivo()?.NombreAliasDestino
		End Get
	End Property

	Friend Overrides Function Code(config As Config) As SqlString
		Return StringUtils.Format("PARTITION ({0})", PredicateList.Code(config))
	End Function
End Class

Friend Class SettingClause
	Inherits ScriptNode

	Public Property Delete As Boolean = False

	Public Property WhenMissingAnd As WhenMatchedAnd

	Friend Property ColumnAsignmentList As ColumnAsignmentList

	Private ReadOnly settingType As SettingType

	''' <summary>
	''' True only when a list exists and holds at least one assignment.
	''' </summary>
	Public Function ConSetting() As Boolean
		Return ColumnAsignmentList IsNot Nothing AndAlso ColumnAsignmentList.Items.Count <> 0
	End Function

	Public Sub New(ByVal type As SettingType)
		Me.settingType = type
	End Sub

	Public Sub New(ByVal type As SettingType, ByVal cols As ColumnAsignmentList)
		Me.settingType = type
		Me.ColumnAsignmentList = cols
	End Sub

	''' <summary>
	''' Maps the clause type to its keyword: OnUpdate gives WHEN UPDATE, OnInsert gives WHEN INSERT,
	''' OnMissing gives WHEN MISSING, and any other type gives WHEN MODIFIED. Only the OnMissing
	''' DELETE form renders without reading ColumnAsignmentList.
	''' </summary>
	Friend Overrides Function Code(config As Config) As SqlString
		If settingType = SettingType.[OnUpdate] Then
			Return StringUtils.Format("WHEN UPDATE THEN SET {0}", ColumnAsignmentList.Code(config))
		ElseIf settingType = SettingType.OnInsert Then
			Return StringUtils.Format("WHEN INSERT THEN SET {0}", ColumnAsignmentList.Code(config))
		ElseIf settingType = SettingType.OnMissing Then
			Dim andtxt = "WHEN MISSING"
			' The extra condition's SQL is appended with no separator added, so its own text must
			' supply any leading space.
			andtxt &= If(WhenMissingAnd Is Nothing, "", WhenMissingAnd.Code(config).SQL)
			If Delete Then
				Return $"{andtxt} THEN DELETE"
			Else
				Return $"{andtxt} THEN SET {ColumnAsignmentList.Code(config)}"
			End If
		Else
			Return StringUtils.Format("WHEN MODIFIED THEN SET {0}", ColumnAsignmentList.Code(config))
		End If

	End Function


	''' <summary>
	''' Always returns a new list, which is empty when ConSetting is False, so the Union calls never
	''' receive Nothing.
	''' </summary>
	Public Function Asignaciones() As IEnumerable(Of ColumnAssigmentItem)
		Dim res As New List(Of ColumnAssigmentItem)
		If ConSetting() Then
			res.AddRange(ColumnAsignmentList.Items)
		End If
		Return res
	End Function

End Class

Friend Class ColumnAsignmentList
	Inherits ScriptNodeList(Of ColumnAssigmentItem)

	Public Sub New(primero As ColumnAssigmentItem)
		MyBase.New(primero)


	End Sub

End Class

Friend Class ColumnAssigmentItem
	Inherits ScriptNode

	Public Property ColumnName As ColumnName

	Public Property Expression As Expression

	''' <summary>
	''' Assigns getdate() to the named column, with the name passed through EncorchetaSiToca.
	''' </summary>
	Public Sub New(column As String)
		ColumnName = New ColumnName(column.EncorchetaSiToca)
		Expression = "getdate()".ToExpression
	End Sub

	Public Sub New(id As ColumnName, expr As Expression)
		ColumnName = id
		Expression = expr
	End Sub

	''' <summary>
	''' Only unqualified names are accepted: "col" passes, while "t.col" splits into two parts and
	''' throws.
	''' </summary>
	Protected Friend Overrides Sub Inicializar()
		If ColumnName.FullName.Split(".").Count <> 1 Then
			Throw New QueryException(StringUtils.Format("Asginación de '{0}' incorrecta", Campo))
		End If
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Return StringUtils.Format("{0}={1}", Campo.EncorchetaSiToca, Expression.Code(config))
	End Function

	Public Function Campo() As String
		Return ColumnName.FullName
	End Function

	Public Function ExpressionSQL() As String
		Return Expression.SQL
	End Function

End Class


Friend Class Source
	Inherits ScriptNode
	Implements ISource

	''' <summary>
	''' The materializations of the queries inside the source.
	''' </summary>
	Friend Function SentenciasMaterializacion(config As Config) As IEnumerable(Of SqlString)
		' Flattens the materialization statements of every inner materializable query into one
		' list.
		Return ConsultasMaterializablesInteriores.SelectMany(Function(c) c.SentenciasMaterializacion(config)).ToList
	End Function

	ReadOnly UnionStatement As UnionStatement
	Public Property TableIdentifier As TableName = Nothing

	ReadOnly ColumnList As ColumnList = Nothing

	Friend SentenciaSelect As SelectStm = Nothing

	ReadOnly WhereClause As WhereClause

	Public ReadOnly Property MaterializeInto As Materialize Implements ISource.MaterializeInto

	''' <summary>
	''' Alias used when the source has no table, or when a filtered table is rewritten as a query.
	''' </summary>
	Private Const NombreSourceWith As String = "query"

	Sub New(ByVal materialize As Materialize, ByVal tabla As TableName)
		MaterializeInto = materialize
		Me.TableIdentifier = tabla
	End Sub

	Sub New(ByVal materialize As Materialize, ByVal tabla As TableName, ByVal columns As ColumnList, ByVal where As WhereClause)
		MaterializeInto = materialize
		Me.TableIdentifier = tabla
		Me.ColumnList = columns
		Me.WhereClause = where
	End Sub

	''' <summary>
	''' The union's first node becomes SentenciaSelect, so Columns, Query and Code all read from it.
	''' </summary>
	Sub New(ByVal materialize As Materialize, ByVal sel As UnionStatement)
		MaterializeInto = materialize
		SentenciaSelect = sel.Nodes.First
		Me.UnionStatement = sel
	End Sub

	Public ReadOnly Property Materialize As Boolean Implements ISource.Materialize
		Get
			Return MaterializeInto IsNot Nothing
		End Get
	End Property

	Public ReadOnly Property Query As ISydadexConsulta Implements ISource.Query
		Get
			Return SentenciaSelect
		End Get
	End Property

	''' <summary>
	''' A select statement takes priority over a column list; with neither, an empty sequence is
	''' returned.
	''' </summary>
	Public Function Columns() As IEnumerable(Of Column)
		If SentenciaSelect IsNot Nothing Then
			Return SentenciaSelect.Columns
		ElseIf ColumnList IsNot Nothing Then
			Return ColumnList.Columns
		Else
			Return {}
		End If
	End Function

	''' <summary>
	''' Returns the alias names of the columns that carry the PK mark.
	''' </summary>
	Public Function ColumnasClave() As IEnumerable(Of String)
		Return Columns.Where(Function(c) c.TieneMarcaPK).Select(Function(c) c.AliasName).ToList
	End Function

	''' <summary>
	''' Every entry in a column list must be a plain column name; any other expression throws.
	''' </summary>
	Protected Friend Overrides Sub Inicializar()
		If ColumnList IsNot Nothing Then
			For Each x In ColumnList.Items
				If Not x.Expression.IsColumnName Then
					Throw New QueryException("Todas las expresiones deben ser campos.")
				End If
			Next
		End If
	End Sub

	Function Sentencia() As SelectStm
		Return SentenciaSelect
	End Function

	''' <summary>
	''' A select source returns its generated statement. A table with a non-empty WHERE is
	''' rewritten; columns a,b on table T with filter x=1 give "SELECT a,b FROM T WHERE x=1". Any
	''' other source returns Nothing.
	''' </summary>
	Friend Function SentenciaSource(config As Config) As SentenciaSQL 'Esta funcion tan solo vale para saber de que tipo es Source, si simple o compleja
		If Sentencia() IsNot Nothing Then
			Return Sentencia.SentenciaGenerada(config)
		ElseIf WhereClause IsNot Nothing AndAlso WhereClause.PredicateList.Nodes.Count <> 0 Then
			'HAY que reescribir la sentencia a llamar con el WHERE, porque si no no devolverá nada
			Dim txt = $"SELECT {String.Join(",", ColumnList.Columns.Select(Function(C) C.SQL))} FROM {TableIdentifier.FullName} WHERE {WhereClause.PredicateList.SQL}"
			Return New SentenciaSQL(New AnySql(txt))
		End If
		Return Nothing
	End Function

	Public ReadOnly Property SourceAlias As String
		Get
			' A missing table or a non-empty WHERE selects the fixed "query" alias, which matches
			' the rewrite done in SentenciaSource.
			If TableIdentifier Is Nothing Or (WhereClause IsNot Nothing AndAlso WhereClause.PredicateList.Nodes.Count <> 0) Then
				Return NombreSourceWith 'Nombre de relación en el with
			Else
				Return TableIdentifier.FullName
			End If
		End Get
	End Property

	Friend ReadOnly Property [Alias] As String
		Get
			' Keeps the last dotted segment, so "dbo.Clientes" becomes "Clientes".
			Return SourceAlias.Split(".").Last
		End Get
	End Property

	Public Overrides Property Catalog As ICatalog
		Get
			Return MyBase.Catalog
		End Get
		Set(value As ICatalog)
			MyBase.Catalog = value
		End Set
	End Property

	''' <summary>
	''' The materialize prefix is written only outside SQL output. A select source gets IniRemotes
	''' before it is rendered, and a column-list source renders as table(columns), with its WHERE on
	''' a new line when the filter is non-empty.
	''' </summary>
	Friend Overrides Function Code(config As Config) As SqlString
		Dim Sql As New StringBuilder
		If MaterializeInto IsNot Nothing And Not config.IsSql Then
			Sql.Append(MaterializeInto.Code(config) & " ")
		End If
		If SentenciaSelect IsNot Nothing Then
			SentenciaSelect.IniRemotes(config)
			Sql.Append(SentenciaSelect.Code(config))
		ElseIf ColumnList IsNot Nothing Then
			'TableName es nulo. nos indica una consulta a Generic Object
			Sql.Append($"{TableIdentifier.FullName}({String.Join(",", ColumnList.Columns.Select(Function(c) c.Code(config)))})")
			If WhereClause IsNot Nothing AndAlso WhereClause.PredicateList.Nodes.Count <> 0 Then ' #760
				Sql.AppendLine
				Sql.AppendLine("WHERE " & DirectCast(WhereClause.PredicateList, Expression).Code(config))
			End If
		Else
			Sql.Append($"{TableIdentifier.FullName}")
		End If
		Return Sql.ToString
	End Function

End Class
