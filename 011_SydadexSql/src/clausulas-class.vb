' Builds the FROM and JOIN part of statements and the join conditions inside it.
' QueryJoinList.Code validates its joins, writes the first table, then asks each join for its
' JoinCode, adding extra parentheses when the dialect wants them. OnClause gives a join condition
' either as a predicate or as a UsingDefinition and caches its SQL text. On first access,
' UsingDefinition.Columns fills the UsingColumn1 and UsingColumn2 of each ColumnAndAlias it holds,
' which requires the definition to sit under a QueryJoin. Unpivot is a join whose text is a
' complete UNPIVOT clause.
Imports Sydadex.Sql.ExtensionesDeString
Imports Sydadex.Sql.ExtensionesDeDialect

Class QueryJoinList
    Inherits ScriptNode
    Implements IClausulaFrom
    'Válida para UPDATE Y DELETE
    Public Property FromTable As QueryTable
    Public Property CheckSnowflake As Checksnowflake
    Private _IsRemote As Boolean
    Public ReadOnly Property IsRemote As Boolean
        Get
            Return _IsRemote
        End Get
    End Property
    Public Property IsSelectFromSchema As Boolean = False
    Friend Property Items As IEnumerable(Of QueryJoin)

    'Para crear la lista de joins en un select/update/delete
    Public Sub New()
        Me.Items = New QueryJoin() {}
    End Sub

    Public Sub New(table As QueryTable, joins As IEnumerable(Of QueryJoin))
        ' Only this constructor marks the list as remote and sets FromTable; Code reads FromTable,
        ' so lists made with the other constructors need FromTable assigned before rendering.
        _IsRemote = True
        Me.FromTable = table
        Me.Items = joins
    End Sub

    Public Sub New(join As QueryJoin)
        Me.Items = {join}
    End Sub

    Public Sub Add(join As QueryJoin)
        ' Union places the new join first and drops one equal to a join already in the list; Items
        ' becomes a deferred query that is evaluated again on each enumeration.
        Me.Items = {join}.Union(Items)
    End Sub

    Private Sub Check()
        For Each j In Me.Items
            ' Cross joins, APPLY and UNPIVOT have no second table to match, so only the other join
            ' kinds must resolve both of their tables.
            Dim comprobarTablasPorJoinType = Not {JoinType.CrossJoin, JoinType.CrossApply, JoinType.OuterApply, JoinType.Unpivot}.Contains(j.JoinType)
            ' A join of another kind missing either table stops rendering with a QueryException
            ' that shows the join text on one line.
            If comprobarTablasPorJoinType AndAlso (j.FromTable1() Is Nothing Or j.FromTable2() Is Nothing) Then
                Throw New QueryException("Definición de JOIN incorrecta. Tabla no encontrada en: " & j.SQL.EnUnaLinea, Nothing)
            End If
        Next
    End Sub

    Public Function Code(config As Config) As SqlString Implements QueryCode.Code
        Check()
        'Y si los otros también lo permitieran sin parentesis...
        Dim joinsTipoAccess = config.Dialect.JoinsTipoAccess

        Dim sb = New System.Text.StringBuilder()
        Dim from = If(IsSelectFromSchema, "FROM SCHEMA ", "FROM ")
        If joinsTipoAccess Then
            'Falla con "RIGHT JOIN DEP RIGHT JOIN EMP ON (DEP.DEPNO=EMP.DEPNO) ON (DEP.DEPNO=EMP.DEPNO)"
            from &= New String("(", Items.Count)
        End If
        Dim firstTableString = Me.FromTable.TableCode(Me.IsRemote, config)
        'Agrupamos por los tabuladores para que las líneas blancas aparezcan bien entre tabuladores
        If Not firstTableString.Lineas.Count = 1 Then
            ' A table whose code spans several lines, such as a subquery, is indented under "FROM
            ' " instead of being glued onto it.
            sb.AppendLine(AgregaTabulado(from, firstTableString))
        Else
            sb.AppendLine(from & firstTableString)
        End If

        ' Joins marked remote are written only when the list itself is remote or the target is
        ' RenreVo. Otherwise they are left out.
        Dim remote = Me.IsRemote Or config.IsRenreVo

        For Each qj In Me.Items
            ' A join not marked remote is always written; a remote one only when the flag above
            ' allows it.
            If remote Or Not qj.IsRemote Then
                Dim codigoJoin = qj.JoinCode(Me.IsRemote, config)
                ' A join that returns no code writes nothing, not even the closing parenthesis.
                If codigoJoin IsNot Nothing And joinsTipoAccess Then
                    sb.AppendLine(codigoJoin & ")")
                ElseIf codigoJoin IsNot Nothing Then
                    sb.AppendLine(codigoJoin)
                End If
            End If
        Next
        Return sb.ToString
    End Function

    Public Function SentenciaCheckSnowflake(config As Config) As String
        Dim ch = Me.CheckSnowflake
        If ch Is Nothing Then
            ' Without a configured check, a fresh one built with Nothing is used for this call
            ' only and is not stored back.
            ch = New Checksnowflake(Nothing)
        End If
        Return ch.GetSentences(Me, config)
    End Function

    Public Overrides Function ToString() As String
        Return "JOIN LIST"
    End Function

    ''' <summary>
    ''' Yields the first table and then each join's table, in list order.
    ''' </summary>
    Public Iterator Function FromTables() As IEnumerable(Of QueryTable)
        Yield Me.FromTable
        For Each i In Me.Items
            Yield i.FromTable
        Next
    End Function
End Class

Class OnClause
    Inherits ScriptNode
    Friend ReadOnly Predicate As PredicateList
    Friend ReadOnly UsingDefinition As UsingDefinition
    ''' <summary>
    ''' Caches the SQL text of the condition; it is filled on the first SQL render and reused by
    ''' every later SQL render, while non-SQL output is rebuilt each time.
    ''' </summary>
    Private _Code As String

    Public Sub New(usingDef As UsingDefinition)
        UsingDefinition = usingDef
    End Sub

    Public Sub New(predicate As PredicateList)
        Me.Predicate = predicate
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then
            If _Code Is Nothing Then
                If Me.Predicate IsNot Nothing Then
                    _Code = Me.Predicate.Code(config)
                ElseIf Me.UsingDefinition IsNot Nothing Then
                    _Code = Me.UsingDefinition.Code(config)
                Else
                    Throw New NotImplementedException()
                End If
            End If
            Return _Code
        End If
        ' Outside SQL the USING form is kept as written instead of being expanded into equalities.
        If Me.UsingDefinition IsNot Nothing Then
            Return Me.UsingDefinition.Code(config)
        End If
        Return Me.Predicate.Code(config)
    End Function

    Friend Function Subexpresiones() As IEnumerable(Of Expression)
        If Me.Predicate IsNot Nothing Then
            Return Me.Predicate.Subexpresiones
        Else
            ' A USING clause contributes no subexpressions, only the predicate form does.
            Return New Expression() {}
        End If
    End Function

    Friend Function CamposJoin() As IEnumerable(Of String)
        ' Returns Nothing for an ON clause, unlike UsingColumnsTable2, which returns an empty
        ' list.
        Return If(Me.UsingDefinition Is Nothing, Nothing, Me.UsingDefinition.UsingColumnsTable2())
    End Function

    Public Function EsUsing() As Boolean
        Return Me.UsingDefinition IsNot Nothing
    End Function

    Public Function Tablas() As IEnumerable(Of String)
        'Si es con ON, lo primero que se carga en el LUID_OBJETOS es la tabla base del primer 
        'SELECT padre que pueda tener el ON. Para ello, recuperamos de aquí las tablas y 
        'si es un USING recuperamos el usingdefinition
        If Me.Predicate IsNot Nothing Then
            ' Takes the first part of each field identifier, so a condition a.x = b.y yields a and
            ' b; repeated tables are kept.
            Return (From i In Me.Predicate.Identificadores
                    Where i.EsIdentificadorDeCampo
                    Select i.Partes.First).ToList
        ElseIf Me.UsingDefinition IsNot Nothing Then
            ' For USING only the alias of the definition's own table is reported.
            Return {Me.UsingDefinition.TableAliasName.Name}
        End If
        Throw New NotImplementedException
    End Function

    Public Function UsingColumnsTable1() As IEnumerable(Of String)
        If Me.UsingDefinition IsNot Nothing Then
            Return Me.UsingDefinition.UsingColumnsTable1
        End If
        Return New List(Of String)
    End Function

    Public Function UsingColumnsTable2() As IEnumerable(Of String)
        If Me.UsingDefinition IsNot Nothing Then
            Return Me.UsingDefinition.UsingColumnsTable2
        End If
        Return New List(Of String)
    End Function

    Friend ReadOnly Property ReferencedColumns As IEnumerable(Of ColumnName)
        Get
            If Me.Predicate IsNot Nothing Then
                Return Me.Predicate.DescendientesTipo(Of ColumnName)
            ElseIf Me.EsUsing Then
                ' Each USING pair contributes both of its generated names; reading Columns fills
                ' them in if that has not happened yet.
                Return Me.UsingDefinition.Columns.SelectMany(Function(c) {c.UsingColumn1, c.UsingColumn2}).ToList
            Else
                Return New ColumnName() {}
            End If
        End Get
    End Property
End Class

Class ColumnAndAlias
    Inherits ScriptNode
    Private ReadOnly Column As ColumnName
    Private ReadOnly AliasName As ColumnName
    Public Sub New(column As ColumnName)
        Me.Column = column
    End Sub

    Public Sub New(column As ColumnName, aliasName As ColumnName)
        Me.Column = column
        Me.AliasName = aliasName
    End Sub

    Friend Function NombreCampo() As String
        Return Me.Column.FullName
    End Function

    Friend Function NombreAlias() As String
        ' Without an alias, the column's own full name serves as the alias.
        Return If(Me.AliasName Is Nothing, Me.NombreCampo, Me.AliasName.FullName)
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If Me.AliasName Is Nothing Then
            Return Me.Column.Code(config)
        Else
            Return $"{Me.Column.Code(config)} {Me.AliasName.Code(config)}"
        End If
    End Function

    ''' <summary>
    ''' These three are left empty by the constructors and are set by UsingDefinition.Columns.
    ''' </summary>
    Public Property UsingDefinition As UsingDefinition
    Public Property UsingColumn1 As ColumnName
    Public Property UsingColumn2 As ColumnName
End Class

Class ColumnAndAliasList
    Inherits ScriptNodeList(Of ColumnAndAlias)
    Sub New(c As ColumnAndAlias)
        MyBase.New(c)
    End Sub

    Sub New(columns As ColumnNameList)
        For Each c In columns.Items
            ' Only single-part names are accepted: a qualified name such as t.c throws a
            ' CronoException.
            If c.FullName.DividePorPuntosConsiderandoCorchetes.Count <> 1 Then Throw New CronoException("Campo no reconocido")
            Me.Items.Add(New ColumnAndAlias(c, Nothing))
        Next
    End Sub
End Class

Class UsingDefinition
    Inherits ScriptNode
    Public Property OptionalAnd As PredicateList
    Public Property ColumnAndAliasList As ColumnAndAliasList
    Private ReadOnly _TableAliasName As TableAliasName
    Public ReadOnly Property TableAliasName As TableAliasName
        Get
            ' Without an explicit name, the alias of the first table in the FROM clause of
            ' SelectStm is used, and a new TableAliasName is built on each read.
            Return If(_TableAliasName, New TableAliasName(Me.SelectStm.FromClause.Tables.First.TableAlias))
        End Get
    End Property

    Public Sub New(name As TableAliasName, columns As ColumnAndAliasList)
        Me._TableAliasName = name
        Me.ColumnAndAliasList = columns
    End Sub

    Private _Columns As IEnumerable(Of ColumnAndAlias)
    Friend ReadOnly Property Columns As IEnumerable(Of ColumnAndAlias)
        Get
            ' Filled once; later reads return the same items even if ColumnAndAliasList changes.
            ' For table alias t, join alias j and column c with alias d, the pair becomes t.c and
            ' j.d, with bracketing applied where needed.
            If _Columns Is Nothing Then
                _Columns = Me.ColumnAndAliasList.Items
                For Each c In _Columns
                    ' Each item records its owning definition, so an item shared by two
                    ' definitions keeps whichever ran last.
                    c.UsingDefinition = Me
                    Dim column1 = $"{Me.TableAliasName.Name.EncorchetaSiToca}.{c.NombreCampo.EncorchetaSiToca}"
                    Dim column2 = $"{Me.TablaJoin.EncorchetaSiToca}.{c.NombreAlias.EncorchetaSiToca}"
                    c.UsingColumn1 = New ColumnName(column1)
                    c.UsingColumn2 = New ColumnName(column2)
                Next
            End If

            Return _Columns
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        config.ActualDialect()
        If config.IsSql Then
            Dim lineas As New List(Of String)
            For Each c In Me.Columns
                lineas.Add($"{c.UsingColumn1.Code(config)}={c.UsingColumn2.Code(config)}")
            Next
            If Me.OptionalAnd IsNot Nothing Then
                lineas.Add(Me.OptionalAnd.Code(config))
            End If
            ' Produces the equalities joined by AND, for example "t.c=j.d AND t.e=j.e", followed
            ' by the optional extra predicate.
            Return lineas.JoinAND
        Else
            Dim codigo = $"USING {Me.TableAliasName.Code(config)}({Me.ColumnAndAliasList.Code(config)})"
            If Me.OptionalAnd IsNot Nothing Then
                codigo = $"{codigo} AND {Me.OptionalAnd.Code(config)}"
            End If
            Return codigo
        End If
    End Function

    Public Function TablaJoin() As String
        ' Needs an enclosing QueryJoin; the alias of that join's table is the second side of every
        ' USING equality.
        Return Me.AscendienteTipo(Of QueryJoin)().FromTable.TableAlias
    End Function

    Friend Function CamposUsing() As IEnumerable(Of String)
        ' Gives the same names as UsingColumnsTable2.
        Return (From c In Me.ColumnAndAliasList.Items Select c.NombreAlias)
    End Function

    Public Function UsingColumnsTable1() As IEnumerable(Of String)
        Return (From c In Me.ColumnAndAliasList.Items Select c.NombreCampo)
    End Function

    Public Function UsingColumnsTable2() As IEnumerable(Of String)
        Return (From c In Me.ColumnAndAliasList.Items Select c.NombreAlias)
    End Function
End Class

Friend Class Unpivot
    Inherits QueryJoin
    Private ReadOnly ValueColumn As ColumnName
    Private ReadOnly PivotColumn As ColumnName
    Private ReadOnly UnPivotColumns As ColumnNameList
    Private ReadOnly TableAliasName As TableAliasName
    Sub New(valueColumn As ColumnName, pivotColumn As ColumnName, lista As ColumnNameList, [alias] As TableAliasName)
        Me.ValueColumn = valueColumn
        Me.PivotColumn = pivotColumn
        Me.UnPivotColumns = lista
        Me.TableAliasName = [alias]
        ' Setting the base FromTable from the alias lets the join list and its table listing treat
        ' the unpivot alias as this join's table.
        MyBase.FromTable = New QueryTable(Me.TableAliasName)

    End Sub

    Friend Overrides Function JoinCode(remote As Boolean, config As Config) As SqlString
        ' The remote flag has no effect here; the clause is written the same way in every case.
        Return Me.Code(config)
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        config.ActualDialect()
        ' Renders roughly "UNPIVOT (value FOR pivot IN (columns)) alias", joined onto one line.
        Return $"UNPIVOT ({Me.ValueColumn.PartesEncorchetadas(config)} FOR {Me.PivotColumn.PartesEncorchetadas(config)} IN ({Me.UnPivotColumns.Code(config)})) {Me.TableAliasName.Code(config)}".EnUnaLinea
    End Function
End Class
