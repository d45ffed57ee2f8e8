''' <summary>
''' Turns a parsed ETL load (target table, options, declarations and a source query) into the
''' ordered SQL strings that perform it. Codes is the entry point: it emits declarations, then any
''' materialization statements, then inner snowflake checks, then the load statements that
''' SentenciasEtlSql picks from EtlType. Those load statements come from MergeBase, MergeCompleta,
''' MergeDeleteOnly, SentenciaInsert and Delete. All of them read key columns, selected columns,
''' partition filters and audit column names from the shared Source and EtlOptions. Inicializar
''' rejects keys absent from the source query and invalid option combinations for history and
''' truncate loads.
''' </summary>
Friend Class EtlStatement
    Inherits DMLStm
    Implements IConsultaMaterializada
    Implements IEtlStatement
    Public Property EtlType As EtlType Implements IEtlStatement.EtlType 'Enum que define el tipo de carga
    ''' <summary>
    ''' Target table of the load; it is also handed to the base constructor and exposed through
    ''' TargetTable.
    ''' </summary>
    Private ReadOnly TableIdentifier As TableName
    ''' <summary>
    ''' Most generation members dereference this and its sub-clauses directly, so the SQL paths
    ''' expect it to be set; IncludeAuditColumns is the exception and treats Nothing as no audit.
    ''' </summary>
    Public Property EtlOptions As EtlOptionsClause
    Public ReadOnly Property MaterializationName As TableName Implements IConsultaMaterializada.MaterializationName
        Get
            ' Nothing when the source has no MaterializeInto alias.
            Return Me.Source?.MaterializeInto?.TableName
        End Get
    End Property
    ''' <summary>
    ''' Query feeding the load; it supplies columns, key columns, the catalog and its own
    ''' materialization statements.
    ''' </summary>
    Protected ReadOnly Source As Source
    Private ReadOnly Property IEtlStatement_Source As ISource Implements IEtlStatement.Source
        Get
            Return Me.Source
        End Get
    End Property
    Public ReadOnly Property StrategyName As String Implements IEtlStatement.StrategyName
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property AddColumns As Boolean Implements IEtlStatement.AddColumns
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Overridable so subclasses can change it; the interface member below delegates here, so an
    ''' override is also what IEtlStatement callers see.
    ''' </summary>
    Friend Overridable ReadOnly Property AddCreateTable As Boolean
        Get
            Return False
        End Get
    End Property
    Private ReadOnly Property IEtlStatement_AddCreateTable As Boolean Implements IEtlStatement.AddCreateTable
        Get
            Return AddCreateTable
        End Get
    End Property
    Public Overridable ReadOnly Property AddBusinessKey As Boolean Implements IEtlStatement.AddBusinessKey
        Get
            Return False
        End Get
    End Property
    Public ReadOnly Property TargetTable As IIdentifier Implements IEtlStatement.TargetTable
        Get
            Return Me.TableIdentifier
        End Get
    End Property
    ''' <summary>
    ''' Extra partition predicate that FiltroWhereParticion combines with the options' PARTITION
    ''' clause for every type except UpdateHistory.
    ''' </summary>
    Public Property ParticionAdicional As PartitionClause = Nothing
    Public Property DeclareList As DeclareList
    ''' <summary>
    ''' When True, Codes emits no materialization statements, neither for the source nor for this
    ''' statement.
    ''' </summary>
    Friend ConsultasYaMaterializadas As Boolean
    Public Sub New(type As EtlType, tableIdentifier As TableName, opt As EtlOptionsClause, declaration As DeclareList, fuente As Source)
        MyBase.New(InstructionType.Etl, tableIdentifier)
        Me.EtlType = type
        Me.TableIdentifier = tableIdentifier
        Me.EtlOptions = opt
        ' Gives the partition clause a back-reference to the statement that owns it.
        If Me.EtlOptions?.PartitionClause IsNot Nothing Then
            Me.EtlOptions.PartitionClause.EtlStatement = Me
        End If
        Me.DeclareList = declaration
        Me.Source = fuente
    End Sub
    ''' <summary>
    ''' Validates the parsed statement and throws QueryException on the first rule it breaks.
    ''' </summary>
    Protected Friend Overrides Sub Inicializar()
        '  Controlamos que los pks existan en la consulta origen
        Dim columnsOrigen As List(Of String) = Me.CamposSelect().Select(Function(c) c.ToUpperInvariant()).ToList
        Dim missingJoinColumn As String = Me.CamposJoin.Where(Function(c) Not columnsOrigen.Contains(c.ToUpperInvariant())).FirstOrDefault
        If missingJoinColumn IsNot Nothing Then
            Throw New QueryException($"El campo '{missingJoinColumn}' no puede utilizarse como clave porque no aparece en la consulta origen", Nothing)
        End If
        '  Controlamos historicos
        If Me.EtlType = EtlType.UpdateHistory And TypeOf Me Is MergeEtlStm = False Then
            If Not Me.EtlOptions.PartitionClause.ConParticion Then Throw New QueryException("La sentencia UPDATE HISTORY requiere la opción PARTITION, ejemplo: PARTITION (fec_fin_vigencia is null)", Nothing)
            If Not Me.EtlOptions.SettingUpdateClause.ConSetting Then Throw New QueryException("La sentencia UPDATE HISTORY requiere la opción WHEN UPDATE THEN SET para dar de baja registros históricos, ejemplo: WHEN UPDATE THEN SET fec_fin_vigencia=getdate()", Nothing)
            If Not Me.EtlOptions.SettingInsertClause.ConSetting Then Throw New QueryException("La sentencia UPDATE HISTORY requiere la opción WHEN INSERT THEN SET para dar de alra registros, ejemplo: WHEN INSERT THEN SET fec_ini_vigencia=getdate()", Nothing)
        End If
        ' TRUNCATE empties the whole table, so a partition restriction would have no effect and is
        ' rejected.
        If Me.EtlType = EtlType.TruncateInsert AndAlso Me.EtlOptions.PartitionClause.ConParticion Then Throw New QueryException("La sentencia TRUNCATE AND INSERT no admite la opción PARTITION.", Nothing)
    End Sub
    Public Overrides Property Catalog As ICatalog
        Get
            ' Read from the source query rather than stored on this statement.
            Return Me.Source.Catalog
        End Get
        Set(value As ICatalog)
            Throw New NotImplementedException()
        End Set
    End Property
    Public Function TableFullName() As String
        Return TableIdentifier.FullName
    End Function
    ''' <summary>
    ''' Plain table name, used as the target alias in MERGE, join and filter conditions.
    ''' </summary>
    Public Function NombreAliasDestino() As String
        Return TableIdentifier.Name
    End Function

    Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
        ' In IsRenreVo mode a single string is returned that reprints the statement. It holds the
        ' keyword, the bracketed target with the identity clause in parentheses, the options
        ' (except for InsertAllStm), the declarations and the source's code.
        If config.IsRenreVo Then
            Dim renreVo As New Text.StringBuilder
            Dim target As String = Me.TableFullName.EncorchetaConsiderandoPuntos
            Dim idClause As OptionalIdentity = Me.EtlOptions?.IdentityColumn
            If idClause IsNot Nothing Then target &= idClause.Code(config).ToString.Parenthesis
            renreVo.AppendLine($"{EtlTypeName()} {target}")
            If TypeOf Me Is InsertAllStm = False Then
                renreVo.Append(Me.EtlOptions.Code(config))
            End If
            ' "FROM " is written only when the source names a table directly; the source code is
            ' appended after the declarations.
            If Me.Source.TableIdentifier IsNot Nothing Then
                renreVo.Append("FROM ")
            End If

            If Me.DeclareList IsNot Nothing Then renreVo.AppendLine(Me.DeclareList.Code(config))
            renreVo.AppendLine(Me.Source.Code(config))
            Return {renreVo.ToString}
        End If
        Dim resultado As New List(Of SqlString)
        If Me.DeclareList IsNot Nothing Then
            For Each code As DeclareVariable In Me.DeclareList.Items
                ' Each declaration is flattened onto one line before the load statements.
                resultado.Add(code.Code(config).EnUnaLinea)
            Next
        End If
        If Not Me.ConsultasYaMaterializadas Then
            ' When this statement owns its source, only its own materialization is emitted, if any.
            ' Otherwise the source materializes first, and this statement follows only if it is
            ' itself materialized.
            If Me.Source.Padre Is Me Then
                ' A statement that is its own source's parent emits only its own materialization,
                ' because there is no separate source query to materialize first.
                If Me.Materialize Then resultado.AddRange(Me.SentenciasMaterializacion(config))
            Else
                resultado.AddRange(Me.Source.SentenciasMaterializacion(config))
                If Me.Materialize Then
                    resultado.AddRange(Me.SentenciasMaterializacion(config))
                End If
            End If
        End If
        ' Snowflake checks of the source run after all materializations and before any load
        ' statement.
        resultado.AddRange(Me.Source.SentenciasCheckSnowflakesInteriores(config))
        ' Load statements are rendered with the same config, so bracketing and dialect follow it.
        resultado.AddRange(Me.SentenciasEtlSql(config).Select(Function(s) New SqlString(s.SQL(config))))
        Return resultado
    End Function

    ''' <summary>
    ''' Maps a load type to its keyword; Insert is spelled MERGE INCREMENTAL, and any type not
    ''' listed throws NotImplementedException.
    ''' </summary>
    Public Shared Function TipoEtl(t As EtlType) As String
        Select Case t
            Case EtlType.Insert
                Return "MERGE INCREMENTAL"
            Case EtlType.InsertAll
                Return "INSERT ALL INTO"
            Case EtlType.Update
                Return "UPDATE"
            Case EtlType.MergeSoftDelete
                Return "MERGE SOFT DELETE"
            Case EtlType.Upsert
                Return "MERGE"
            Case EtlType.Clone
                Return "MERGE CLONE"
            Case EtlType.DeleteInsert
                Return "DELETE AND INSERT INTO"
            Case EtlType.TruncateInsert
                Return "TRUNCATE AND INSERT INTO"
            Case EtlType.UpdateHistory
                Return "UPDATE HISTORY"
            Case EtlType.UpdateAll
                Return "UPDATE ALL"
            Case EtlType.UpsertAll
                Return "MERGE ALL"
            Case EtlType.Delete
                Return "DELETE"
            Case Else
                Throw New NotImplementedException
        End Select
    End Function

    Protected Overridable ReadOnly Property EtlTypeName As String
        Get
            ' InsertAllStm prints INSERT ALL INTO only for the InsertAll type and plain INSERT
            ' INTO otherwise.
            If TypeOf Me Is InsertAllStm Then
                If Me.EtlType = EtlType.InsertAll Then
                    Return "INSERT ALL INTO"
                Else
                    Return "INSERT INTO"
                End If
            Else
                Return EtlStatement.TipoEtl(Me.EtlType)
            End If
        End Get
    End Property
    ''' <summary>
    ''' True for UpdateAll and UpsertAll; FiltroWhenNeeded then adds no change filter, so every
    ''' matched row is updated even if unchanged.
    ''' </summary>
    Private Function UpdateAll() As Boolean
        Return Me.EtlType = EtlType.UpdateAll Or Me.EtlType = EtlType.UpsertAll
    End Function

    Public Function AliasSource() As String
        Return Me.Source.Alias
    End Function
    ''' <summary>
    ''' Name the generated statements read from: the materialized table if this statement is
    ''' materialized, otherwise the source alias.
    ''' </summary>
    Public ReadOnly Property TablaSource As String
        Get
            If Me.Materialize Then Return Me.MaterializedName
            Return Me.Source.SourceAlias
        End Get
    End Property

    Private Function SentenciasWiths(config As Config) As IEnumerable(Of SentenciaSQL)
        Dim SentenciaSource As SentenciaSQL = Me.Source.SentenciaSource(config)
        ' A materialized statement already reads a real table under MaterializedName, so no
        ' preceding named source statement is produced.
        If SentenciaSource IsNot Nothing And Not Me.Materialize Then
            ' Renamed so the generated statements can refer to the source through AliasSource.
            SentenciaSource.Nombre = Me.AliasSource
            Return {SentenciaSource}
        End If
        Return {}
    End Function
    ''' <summary>
    ''' MERGE whose only clause is WHEN MATCHED built from the advanced option; SentenciasEtlSql
    ''' uses it when that option marks source deletions.
    ''' </summary>
    Private Function MergeDeleteOnly() As SentenciaMerge
        Dim merge As New SentenciaMerge(Me.TableFullName, Me.NombreAliasDestino, Me.TablaSource, Me.AliasSource, Me.CamposJoin) With {.ClausulaWhenMatched = New ClausulaWhenMatched(Me.AdvancedEtlOption)}
        Return merge
    End Function
    ''' <summary>
    ''' Starts from the update MERGE (WHEN MATCHED plus any WHEN NOT MATCHED BY SOURCE) and adds the
    ''' insert branch. For example, source columns A and B, insert setting X=1 and inserted-date
    ''' column fec_alta give columns [A],[B],X,fec_alta and values src.[A],src.[B],1,getdate().
    ''' </summary>
    Private Function MergeCompleta(config As Config) As SentenciaMerge
        Dim mergeEncontrado As SentenciaMerge = UpdateMerge(config)

        Dim listaCampos As New List(Of String)
        Dim listaValores As New List(Of String)

        ' Columns flagged NoMerge or autoincrement are left out; Distinct drops duplicates after
        ' bracketing.
        Dim otrasColumnas As List(Of String) = Me.Source.Columns.Where(Function(c) c.NoMerge = False And c.ISAutoincrement = False).Select(Function(c) c.AliasName.EncorchetaSiToca).Distinct.ToList
        For Each columnaSegura As String In otrasColumnas
            listaCampos.Add(columnaSegura)
            listaValores.Add($"{Me.AliasSource}.{columnaSegura}")
        Next
        listaCampos.AddRange(Me.EtlOptions.SettingsInsert.Select(Function(c) c.Campo))
        listaValores.AddRange(Me.EtlOptions.SettingsInsert.Select(Function(c) c.ExpressionSQL))
        Dim coldate As String = Me.InsertedDateColumnName(config)
        If coldate IsNot Nothing Then
            listaCampos.Add(coldate)
            listaValores.Add(Me.CurrentDate(config))
        End If

        mergeEncontrado.ClausulaWhenNotMatched = New ClausulaWhenNotMatched(Me.AdvancedEtlOption, listaCampos, listaValores)

        Return mergeEncontrado
    End Function

    Private Function Delete() As SentenciaDelete
        ' Without key columns the target rows to delete cannot be matched to source rows.
        If Me.CamposJoin.Count = 0 Then Throw New CronoException("Es necesario especificar los campos clave para hacer un DELETE a partir de una SELECT")
        Dim FromSource As String = Me.TablaSource
        ' The source alias is the last dot-separated part of TablaSource, so "db.dbo.s" correlates
        ' as s.
        Dim aliasSourceDelete As String = FromSource.DividePorPuntosConsiderandoCorchetes.Last.EncorchetaSiToca
        ' With target t and key id this gives t.id=s.id, one equality per key joined by AND,
        ' bracketed where needed.
        Dim WhereJoinCondition As String = Me.CamposJoin.Select(Function(c) StringUtils.Format("{0}.{2}={1}.{2}", Me.NombreAliasDestino.EncorchetaSiToca, aliasSourceDelete, c.EncorchetaSiToca)).JoinAND
        Return New SentenciaDelete(Me.TableFullName, {$"EXISTS (SELECT 1 FROM {FromSource} WHERE {WhereJoinCondition})"})
    End Function

    ''' <summary>
    ''' Null-aware inequality where {0} is the target alias, {1} the source alias and {2} the
    ''' column. A change from NULL to a value, or from a value to NULL, counts as a difference,
    ''' which a plain &lt;&gt; would miss.
    ''' </summary>
    Friend Const PatternDistinctFrom As String = "{0}.{2}<>{1}.{2} OR ({0}.{2} IS NULL AND {1}.{2} IS NOT NULL) OR  ({0}.{2} IS NOT NULL AND {1}.{2} IS NULL)"

    Private Function UpdateMerge(config As Config) As SentenciaMerge
        Return Me.MergeBase(False, config)
    End Function
    ''' <summary>
    ''' Builds the MERGE with settings only and returns Nothing when it has no clause at all;
    ''' UpdateHistory then emits just the insert.
    ''' </summary>
    Private Function InsertUpdateMerge(config As Config) As SentenciaMerge
        Dim mergeOptions As SentenciaMerge = Me.MergeBase(True, config)
        If mergeOptions.ClausulaWhenMatched Is Nothing And mergeOptions.ClausulaWhenNotMatched Is Nothing And mergeOptions.ClausulaWhenNotMatchedBySource Is Nothing Then
            Return Nothing
        End If
        Return mergeOptions
    End Function
    ''' <summary>
    ''' With soloSettings False, each non-key source column is copied as col=src.col. With True,
    ''' only WHEN UPDATE SET settings and audit date columns are assigned.
    ''' </summary>
    Private Function MergeBase(soloSettings As Boolean, config As Config) As SentenciaMerge
        Dim Update As New SentenciaMerge(Me.TableFullName, Me.NombreAliasDestino, Me.TablaSource, Me.AliasSource, Me.CamposJoin)
        Dim ListaSettingeadores As New List(Of String)
        If soloSettings = False Then
            ListaSettingeadores.AddRange(Me.CamposActualizablesFuente.Select(Function(s) StringUtils.Format("{0}={1}.{0}", s.EncorchetaSiToca, Me.AliasSource)))
        End If

        ListaSettingeadores.AddRange(Me.EtlOptions.SettingsUpdate.Select(Function(c) StringUtils.Format("{0}={1}", c.Campo.EncorchetaSiToca, c.ExpressionSQL)))
        Dim UpdatedDateColumn As String = Me.UpdatedDateColumnName(config)
        If UpdatedDateColumn IsNot Nothing Then ListaSettingeadores.Add($"{UpdatedDateColumn.EncorchetaSiToca}={Me.CurrentDate(config)}")
        Dim EndDateColumn As String = Me.EndDateColumnName(config)
        If EndDateColumn IsNot Nothing Then ListaSettingeadores.Add($"{EndDateColumn.EncorchetaSiToca}={Me.CurrentDate(config)}")

        ' WHEN MATCHED is added only when there are non-key source columns, even when soloSettings
        ' skips copying them.
        If Me.CamposActualizablesFuente.Count <> 0 Then
            Update.ClausulaWhenMatched = New ClausulaWhenMatched(ListaSettingeadores)
            ' Matched rows are restricted to the current partition and, unless updating all, to
            ' rows where some non-key column differs.
            Update.ClausulaWhenMatched.Filtros = Me.FiltroWhereParticion(config).Union(Me.FiltroWhenNeeded)
        End If

        Dim DeletedDateColumn As String = Me.DeletedDateColumnName(config)
        ' A WHEN NOT MATCHED BY SOURCE clause is needed when missing rows are deleted, stamped
        ' with a deleted date, or given WHEN MISSING settings.
        If Me.DeleteOnMissing() Or DeletedDateColumn IsNot Nothing Or Me.EtlOptions.MissingClause.ConSetting Or (IsMerge And DeletedDateColumn IsNot Nothing) Then
            Dim ListaBorrados As List(Of String) = Me.EtlOptions.SettingsMissing.Select(Function(c) StringUtils.Format("{0}={1}", c.Campo.EncorchetaSiToca, c.ExpressionSQL)).ToList
            If DeletedDateColumn IsNot Nothing Then ListaBorrados.Add($"{DeletedDateColumn.EncorchetaSiToca}={Me.CurrentDate(config)}")

            Update.ClausulaWhenNotMatchedBySource = New ClausulaWhenNotMatchedBySource(ListaBorrados, DeletedDateColumn)
            If Not (MyClass.EtlType = EtlType.UpdateHistory And Me.EtlOptions.MissingClause.Delete) Then
                'En los historicos, aquellos que ya no son vigentes se marcan incondicionalmente
                Update.ClausulaWhenNotMatchedBySource.Filtros = Me.FiltroWhereParticion(config)
            End If
            ' The user's WHEN MISSING AND condition is appended after the partition filter.
            If Me.EtlOptions.MissingClause.WhenMissingAnd IsNot Nothing Then
                Update.ClausulaWhenNotMatchedBySource.Filtros = Update.ClausulaWhenNotMatchedBySource.Filtros.Concat({Me.EtlOptions.MissingClause.WhenMissingAnd.SearchList.SQL})
            End If
            ' When set, missing target rows are deleted instead of updated with ListaBorrados.
            Update.ClausulaWhenNotMatchedBySource.Delete = Me.DeleteOnMissing
        End If
        Return Update
    End Function
    Public Function DeleteOnMissing() As Boolean
        ' A Clone always removes target rows absent from the source.
        Return Me.EtlOptions.MissingClause.Delete Or Me.EtlType = EtlType.Clone
    End Function

    ''' <summary>
    ''' Only UpdateHistory with audit enabled has an end-date column, named by the context options;
    ''' an empty name counts as none.
    ''' </summary>
    Public Function EndDateColumnName(config As Config) As String
        If Me.IncludeAuditColumns = False Then Return Nothing
        If {EtlType.UpdateHistory}.Contains(MyClass.EtlType) Then
            Return config.Context?.EtlOptions?.EndDateColumnName.NullIfEmpty
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same rule as EndDateColumnName, for the history start date.
    ''' </summary>
    Public Function StartDateColumnName(config As Config) As String
        If Me.IncludeAuditColumns = False Then Return Nothing
        If {EtlType.UpdateHistory}.Contains(MyClass.EtlType) Then
            Return config.Context?.EtlOptions?.StartDateColumnName.NullIfEmpty
        End If
        Return Nothing
    End Function

    Public Function UpdatedDateColumnName(config As Config) As String
        If Not Me.IncludeAuditColumns Then Return Nothing
        ' Update, UpdateAll and UpdateHistory never stamp an updated date.
        If {EtlType.Update, EtlType.UpdateAll, EtlType.UpdateHistory}.Contains(MyClass.EtlType) Then Return Nothing
        Return config.Context?.EtlOptions?.UpdatedDateColumnName.NullIfEmpty
    End Function

    Public Function InsertedDateColumnName(config As Config) As String
        If Not Me.IncludeAuditColumns Then Return Nothing
        ' TruncateInsert and UpdateHistory get no inserted-date column; history rows use the start
        ' and end date columns instead.
        If {EtlType.TruncateInsert, EtlType.UpdateHistory}.Contains(MyClass.EtlType) Then Return Nothing
        Return config.Context?.EtlOptions?.InsertedDateColumnName.NullIfEmpty
    End Function

    ''' <summary>
    ''' Only MergeEtlStm statements stamp deletions. History reuses the end date, so a missing row
    ''' gets closed. No column is used when missing rows are physically deleted.
    ''' </summary>
    Public Function DeletedDateColumnName(config As Config) As String
        If Not Me.IncludeAuditColumns Then Return Nothing
        If Not TypeOf Me Is MergeEtlStm Then Return Nothing
        If MyClass.EtlType = EtlType.UpdateHistory Then Return EndDateColumnName(config)

        ' Si es un  Upsert (merge en el que no hay deletes), no son necesarios los campos de borrado
        If MyClass.EtlType.IsIn(EtlType.Upsert, EtlType.UpsertAll) Then Return Nothing
        If Me.DeleteOnMissing Then Return Nothing
        Return config.Context?.EtlOptions?.DeletedDateColumnName.NullIfEmpty
    End Function
    Public ReadOnly Property IncludeAuditColumns As Boolean
        Get
            ' A statement attached to a LoadStm never adds audit columns.
            If Me.LoadStm IsNot Nothing Then Return False
            If Me.EtlOptions Is Nothing Then Return False
            Return Me.EtlOptions.AddAudit
        End Get
    End Property

    Private ReadOnly Property IsMerge As Boolean
        Get
            Return MyClass.EtlType.IsIn(EtlType.MergeSoftDelete, EtlType.UpsertAll)
        End Get
    End Property


    ''' <summary>
    ''' Without a custom expression in the context options the SQL Server function getdate() is
    ''' used.
    ''' </summary>
    Public Function CurrentDate(config As Config) As String
        Dim customExpression As IExpression = config.Context?.EtlOptions?.CurrentDateExpression
        If customExpression Is Nothing Then Return "getdate()"
        Return customExpression.ToExpressionPropia.SQL
    End Function
    ''' <summary>
    ''' With soloDiferencias, only source rows whose key has no match in the target are inserted: a
    ''' LEFT JOIN to the target, keeping rows where the first key column IS NULL.
    ''' </summary>
    Private Function SentenciaInsert(soloDiferencias As Boolean, config As Config) As ISql
        Dim campos As New List(Of String)
        Dim selecteditos As New List(Of String)
        campos.AddRange(Me.CamposSelect)
        selecteditos.AddRange(Me.CamposSelect.Select(Function(s) $"{Me.AliasSource}.{s.EncorchetaSiToca(config)}"))
        campos.AddRange(Me.EtlOptions.SettingsInsert.Select(Function(setting) setting.Campo))
        selecteditos.AddRange(Me.EtlOptions.SettingsInsert.Select(Function(setting) setting.ExpressionSQL))

        Dim coldate As String = Me.InsertedDateColumnName(config)
        Dim StartDateColumnName As String = Me.StartDateColumnName(config)
        Dim EndDateColumnName As String = Me.EndDateColumnName(config)
        Dim Insert As SentenciaInsert
        ' An inserted-date column takes precedence; otherwise a history load writes its start date
        ' and an open end date.
        If coldate IsNot Nothing Then
            campos.Add(coldate)
            selecteditos.Add(Me.CurrentDate(config))
        ElseIf StartDateColumnName IsNot Nothing Then
            campos.Add(StartDateColumnName)
            selecteditos.Add(Me.CurrentDate(config))
            Dim DefaultEndDate As Date? = config.Context?.EtlOptions?.DefaultEndDate
            If EndDateColumnName IsNot Nothing Then
                campos.Add(EndDateColumnName)
                ' The open end date is the configured DefaultEndDate as a SQL Server literal, or
                ' NULL. FiltroWhereParticion tests for the same value, so new rows count as
                ' current.
                If DefaultEndDate.HasValue Then selecteditos.Add(DefaultEndDate.Value.ToSQL(SqlDialect.SQLServer)) Else selecteditos.Add("NULL")
            End If
        End If
        Insert = New SentenciaInsert(Me.TableIdentifier, Me.TablaSource, Me.AliasSource, campos, selecteditos)

        Dim sentencias As New List(Of SentenciaSQL)
        sentencias.AddRange(Me.SentenciasWiths(config))
        If soloDiferencias Then
            If Me.CamposJoin.Count = 0 Then Throw New QueryException("Es necesario indicar la clave de enlace para efectuar esta carga, ejemplo KEY(campopk1, campopk2)", Nothing)

            Dim withCampos As String
            Dim namedTable As String
            ' Without a partition filter the join goes straight to the target table. Otherwise a
            ' named statement "target" selects key columns from the filtered target, so only rows
            ' in the current partition count as existing. In a history load, a key whose rows are
            ' all closed gets re-inserted.
            If Me.FiltroWhereParticion(config).Count = 0 Then
                namedTable = Me.TableIdentifier.Name.EncorchetaSiToca(config)
                withCampos = Me.TableIdentifier.FullName
            Else
                withCampos = "target"
                namedTable = "target"
                Dim sentenciaTarget As New SentenciaSelect With {
                    .ClausulaSelect = New ClausulaSelect(Me.CamposJoin),
                    .ClausulaFrom = New ClausulaFrom(Me.TableFullName),
                    .ClausulasWhere = New ClausulaWhere(Me.FiltroWhereParticion(config))
                }
                sentencias.Add(New SentenciaSQL(withCampos, sentenciaTarget))
            End If
            Dim JoinEnlace As String = Me.CamposJoin.Select(Function(c) StringUtils.Format("{0}.{2}={1}.{2}", namedTable, Me.AliasSource, c.EncorchetaSiToca(config))).JoinAND
            Dim ClausulaJoin As New ClausulaJoin(JoinType.LeftJoin, withCampos, JoinEnlace)
            Insert.ClausulaFrom = New ClausulaFrom(Me.TablaSource, Me.AliasSource, {ClausulaJoin})
            ' A missed LEFT JOIN leaves every target column NULL, so testing the first key column
            ' is enough.
            Insert.ClausulasWhere = New ClausulaWhere({$"{namedTable}.{Me.CamposJoin.FirstOrDefault.EncorchetaSiToca(config)} IS NULL"})
        End If
        Return New SentenciaSQL(sentencias, Insert)
    End Function

    Private Function CamposJoin() As IEnumerable(Of String)
        Return Me.Source.ColumnasClave
    End Function
    ''' <summary>
    ''' A SELECT * source yields the single column "*".
    ''' </summary>
    Private Function CamposSelect() As IEnumerable(Of String)
        If Me.Source.SentenciaSelect IsNot Nothing AndAlso Me.Source.SentenciaSelect.EsSelectAsterisco Then Return {"*"}
        Return Me.Source.Columns.Where(Function(c) c.NoMerge = False).Select(Function(c) c.AliasName).Distinct.ToList
    End Function

    ''' <summary>
    ''' Source select columns that are not keys; these are the columns a MERGE copies and compares.
    ''' </summary>
    Public Function CamposActualizablesFuente() As IEnumerable(Of String)
        Return Me.CamposSelect.Where(Function(s) Me.CamposJoin.Contains(s) = False).ToList
    End Function
    ''' <summary>
    ''' For UpdateHistory with context options, the filter selects open history rows, for example
    ''' hist.fec_fin IS NULL, or equality with DefaultEndDate when one is configured.
    ''' </summary>
    Public Function FiltroWhereParticion(config As Config) As List(Of String)
        Dim ListaFiltros As New List(Of String)
        Dim cxtConfig As IEtlOptions = config.Context?.EtlOptions
        If MyClass.EtlType = EtlType.UpdateHistory And cxtConfig IsNot Nothing Then
            Dim EndDate As String = $"{Me.NombreAliasDestino}.{Me.EndDateColumnName(config).EncorchetaSiToca}"
            If cxtConfig.DefaultEndDate.HasValue Then
                ListaFiltros.Add($"{EndDate}={cxtConfig.DefaultEndDate.Value.ToSQL(SqlDialect.SQLServer)}")
            Else
                ListaFiltros.Add($"{EndDate} IS NULL")
            End If
        Else
            For Each particion As PartitionClause In {Me.ParticionAdicional, Me.EtlOptions.PartitionClause}
                ' Each non-empty partition clause adds its SQL filter; Nothing clauses are
                ' skipped.
                If particion?.PredicateList IsNot Nothing Then ListaFiltros.Add(particion.FiltroSql)
            Next
        End If
        Return ListaFiltros
    End Function

    Private ReadOnly Property AdvancedEtlOption As AdvancedEtlOption
        Get
            Return Me.EtlOptions.AdvancedEtlOption
        End Get
    End Property
    ''' <summary>
    ''' Builds the WHEN MATCHED change condition. Each non-key column contributes a null-aware
    ''' inequality and these are OR-ed together. A non-delete advanced option is OR-ed in, and a
    ''' delete-type one is negated and AND-ed in front. It returns no filter for UpdateAll and
    ''' UpsertAll.
    ''' </summary>
    Public Function FiltroWhenNeeded() As IEnumerable(Of String)
        If Me.UpdateAll = False Then
            Dim listaDistinct As List(Of String) = Me.CamposActualizablesFuente.Select(Function(s) StringUtils.Format(PatternDistinctFrom, Me.NombreAliasDestino.EncorchetaSiToca, Me.AliasSource.EncorchetaSiToca, s.EncorchetaSiToca)).ToList
            If Me.AdvancedEtlOption IsNot Nothing AndAlso Not Me.AdvancedEtlOption.IsDelete Then listaDistinct.Add($"({Me.AdvancedEtlOption.SQL})")
            Dim filtro As String = $"({String.Join(vbCrLf & "OR ", listaDistinct)})"
            If Me.AdvancedEtlOption IsNot Nothing AndAlso Me.AdvancedEtlOption.IsDelete Then
                filtro = $"NOT ({Me.AdvancedEtlOption.SQL}) AND {vbCr}{filtro}"
            End If
            Return {filtro}
        Else
            Return {}
        End If
    End Function
    Friend Property LoadStm As LoadStm

    ''' <summary>
    ''' Alias "query" that carries a Materialize marker, used whenever the source is materialized.
    ''' </summary>
    Friend DefaultAliasName As New TableAliasName("query") With {.MaterializeInto = New Materialize}
    Private _AliasName As TableAliasName
    Public Property AliasName As TableAliasName Implements IConsultaMaterializada.AliasName
        Get
            ' Whenever the source is materialized the getter stores and returns DefaultAliasName
            ' in place of any assigned alias.
            If Me.Source.Materialize Then _AliasName = DefaultAliasName
            Return _AliasName
        End Get
        Set(value As TableAliasName)
            _AliasName = value
        End Set
    End Property
    Public ReadOnly Property CreateTable As ICreateTable Implements IEtlStatement.CreateTable
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property IdentityColumn As String Implements Sql.IEtlStatement.IdentityColumn
        Get
            ' Nothing when the options have no identity clause.
            Return Me.EtlOptions.IdentityColumn?.ColumnName.OnlyColumnName
        End Get
    End Property
    Public ReadOnly Property IsIdentityColumnClustered As Boolean Implements Sql.IEtlStatement.IsIdentityColumnClustered
        Get
            Return Me.Identitycolumn IsNot Nothing AndAlso Me.EtlOptions.IdentityColumn.IsClustered
        End Get
    End Property
    Public Function SentenciaMaterializada(config As Config) As Sql.SelectStm Implements Sql.IConsultaMaterializada.SentenciaMaterializada
        ' The materialized query is the source's statement; a source without one throws
        ' NotSupportedException.
        If Me.Source.Sentencia IsNot Nothing Then Return Me.Source.Sentencia
        Throw New NotSupportedException
    End Function
    Private Function IQueryMaterialice_UniqueConstraintColumns(config As Config) As IEnumerable(Of String) Implements Sql.IConsultaMaterializada.UniqueConstraintColumns
        ' DeleteInsert declares no unique columns; every other type uses the key columns.
        If {EtlType.DeleteInsert}.Contains(MyClass.EtlType) Then Return Nothing
        Return Me.CamposJoin
    End Function

    ''' <summary>
    ''' Lazily yields the load statements for the type, in execution order. A delete or truncate
    ''' comes before its insert. In UpdateHistory the MERGE closes changed current rows before the
    ''' insert adds their new versions.
    ''' </summary>
    Private Iterator Function SentenciasEtlSql(config As Config) As IEnumerable(Of ISql)
        Select Case Me.EtlType
            Case EtlType.Update, EtlType.UpdateAll
                Yield New SentenciaSQL(Me.SentenciasWiths(config), Me.UpdateMerge(config))
            Case EtlType.MergeSoftDelete, EtlType.UpsertAll, EtlType.Upsert, EtlType.Clone
                ' The delete-only MERGE runs first, then the full MERGE for updates and inserts.
                If Me.AdvancedEtlOption IsNot Nothing AndAlso Me.AdvancedEtlOption.IsDelete Then
                    'Disponemos de un filtro que detecta que se BORRA en el Source, las columns no clave son irrelevantes ya que no se utilizan en el MERGE
                    Yield New SentenciaSQL(Me.SentenciasWiths(config), Me.MergeDeleteOnly)
                End If
                Yield New SentenciaSQL(Me.SentenciasWiths(config), Me.MergeCompleta(config))
            Case EtlType.Insert
                ' With keys the insert is incremental; without them every source row is inserted.
                Dim soloDiferencias As Boolean = Me.CamposJoin.Count <> 0
                Yield Me.SentenciaInsert(soloDiferencias, config)
            Case EtlType.InsertAll
                Dim soloDiferencias As Boolean = Me.CamposJoin.Count <> 0
                Yield Me.SentenciaInsert(False, config)
            Case EtlType.DeleteInsert
                ' With no keys, or with a partition filter, rows are deleted by the partition
                ' filter; otherwise only target rows whose keys appear in the source are deleted.
                If Me.CamposJoin.Count = 0 Or Me.FiltroWhereParticion(config).Count <> 0 Then
                    Yield New SentenciaDelete(Me.TableFullName, Me.FiltroWhereParticion(config))
                Else
                    Yield New SentenciaSQL(Me.SentenciasWiths(config), Me.Delete)
                End If
                Yield Me.SentenciaInsert(False, config)
            Case EtlType.TruncateInsert
                Yield New SentenciaTruncate(Me.TableFullName)
                Yield Me.SentenciaInsert(False, config)
            Case EtlType.UpdateHistory
                Dim m As SentenciaMerge = Me.InsertUpdateMerge(config)
                If m Is Nothing Then
                    Yield Me.SentenciaInsert(True, config)
                Else
                    Yield New SentenciaSQL(Me.SentenciasWiths(config), m)
                    Yield Me.SentenciaInsert(True, config)
                End If
            Case EtlType.Delete
                Yield New SentenciaSQL(Me.SentenciasWiths(config), Me.Delete)
            Case Else
                Throw New NotImplementedException
        End Select
    End Function

End Class
