Imports System.Runtime.CompilerServices

' Query analysis over a catalog: its tables and joins form a graph in which a join goes from the
' table that holds the key (Table1, e.g. a fact table) to the table it points to (Table2). A
' central table is one no other table reaches; a diagram is the tree of joins from a table.

''' <summary>
''' A table of a catalog or of a query. Low priority: a program's own fuller table (ValmeZo's
''' CommonTable) is the one a catalog's TABLE is read as.
''' </summary>
<SerializationPriority(SerializationPriorities.Low)>
Public Class Table
    Implements ITable

    Public Property TableAlias As String Implements ITable.TableAlias
    Public Property TableName As String Implements ITable.TableName
    Public Property Subquery As ISydadexConsulta Implements ITable.Subquery
    Public Property PkColumns As IEnumerable(Of String) Implements ITable.PkColumns
    Public Property IsTimeTable As Boolean Implements ITable.IsTimeTable
    Public Property YearColumn As String Implements ITable.YearColumn
    Public Property QuarterColumn As String Implements ITable.QuarterColumn
    Public Property MonthColumn As String Implements ITable.MonthColumn
    Public Property OrderColumns As IEnumerable(Of String) Implements ITable.OrderColumns
    Public Property DetailTableAlias As String Implements ITable.DetailTableAlias
    Public Property AdditionalTables As IEnumerable(Of String) Implements ITable.AdditionalTables
    Public Property SecurityJoin As IJoin Implements ITable.SecurityJoin
    Public Property RowsCount As Integer Implements ITable.RowsCount
    Public Property WhereClause As IExpression Implements ITable.WhereClause
    Public Property TableColumns As IEnumerable(Of ITableColumn) Implements ITable.TableColumns
    Public Property Catalog As ICatalog Implements ITable.Catalog
    Public Property Diagram As IDiagram Implements ITable.Diagram
    Public Property Materialize As Boolean Implements ITable.Materialize

    Public Overrides Function ToString() As String
        Return If(TableAlias, TableName)
    End Function
End Class

Namespace Execution

''' <summary>
''' A join of a catalog between two of its tables, named by their aliases (built by QueryJoin.ToJoin).
''' Low priority, as Table.
''' </summary>
<SerializationPriority(SerializationPriorities.Low)>
Public Class Join
    Implements IJoin

    Public Property TableAlias1 As String Implements IJoin.TableAlias1
    Public Property TableAlias2 As String Implements IJoin.TableAlias2
    Public Property JoinType As JoinType Implements IJoin.JoinType
    Public Property Predicate As IExpression Implements IJoin.Predicate
    Public Property UsingColumnsTable1 As IEnumerable(Of String) Implements IJoin.UsingColumnsTable1
    Public Property UsingColumnsTable2 As IEnumerable(Of String) Implements IJoin.UsingColumnsTable2
    Public Property Catalog As ICatalog Implements IJoin.Catalog
    Public Property Priority As Integer Implements IJoin.Priority

    Public Function Table1() As ITable Implements IJoin.Table1
        Return Catalog?.Tables?.FirstOrDefault(Function(t) String.Equals(t.TableAlias, TableAlias1, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function Table2() As ITable Implements IJoin.Table2
        Return Catalog?.Tables?.FirstOrDefault(Function(t) String.Equals(t.TableAlias, TableAlias2, StringComparison.OrdinalIgnoreCase))
    End Function
End Class

End Namespace

''' <summary>
''' A node of the join tree of a table: the table, the join that reaches it from its parent and
''' the paths that go on from it.
''' </summary>
Public Class Diagram
    Implements IDiagram

    Public Event DiagramChanged(sender As Object, args As EventArgs) Implements IDiagram.DiagramChanged

    Private _Table As ITable
    Public Property Table As ITable Implements IDiagram.Table
        Get
            Return _Table
        End Get
        Set(value As ITable)
            _Table = value
            RaiseEvent DiagramChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Public Property Join As IJoin Implements IDiagram.Join
    Public Property Paths As New List(Of IDiagram) Implements IDiagram.Paths
    Public Property IsReachableFromCenter As Boolean = True Implements IDiagram.IsReachableFromCenter
    Public Property Parent As Diagram

    Public ReadOnly Property DistanceFromCenter As Integer Implements IDiagram.DistanceFromCenter
        Get
            Return If(Parent Is Nothing, 0, Parent.DistanceFromCenter + 1)
        End Get
    End Property

    Public ReadOnly Property Priority As Integer Implements IDiagram.Priority
        Get
            Return If(Join Is Nothing, 0, Join.Priority)
        End Get
    End Property
End Class

Public Module ExtensionesDeCatalogoSql

    ''' <summary>
    ''' Links tables and joins to the catalog and gives each table its diagram.
    ''' </summary>
    <Extension> Public Sub InitializeCatalog(cat As ICatalog)
        If cat.Tables Is Nothing Then cat.Tables = New List(Of ITable)
        If cat.Joins Is Nothing Then cat.Joins = New List(Of IJoin)
        For Each t In cat.Tables
            t.Catalog = cat
        Next
        For Each j In cat.Joins
            j.Catalog = cat
        Next
        For Each t In cat.Tables
            t.Diagram = t.CreateDiagram(cat.Tables)
        Next
    End Sub

    ''' <summary>
    ''' The joins that leave the table, by priority.
    ''' </summary>
    <Extension> Public Function JoinsFrom(cat As ICatalog, table As ITable) As IEnumerable(Of IJoin)
        If cat?.Joins Is Nothing Then Return {}
        Return cat.Joins.Where(Function(j) j.Table1 Is table).OrderBy(Function(j) j.Priority).ToList
    End Function

    ''' <summary>
    ''' The ON condition of a join: its predicate, or the equality of its USING columns.
    ''' </summary>
    <Extension> Friend Function PredicadoSql(join As IJoin, config As Config) As String
        If join.Predicate IsNot Nothing Then Return join.Predicate.ToExpressionPropia.Code(config)
        Dim a1 = join.TableAlias1.EncorchetaSiToca
        Dim a2 = join.TableAlias2.EncorchetaSiToca
        Dim columnas1 = join.UsingColumnsTable1.EmptyIfNull.ToList
        Dim columnas2 = If(join.UsingColumnsTable2 Is Nothing OrElse Not join.UsingColumnsTable2.Any, columnas1, join.UsingColumnsTable2.ToList)
        Return columnas1.Zip(columnas2, Function(c1, c2) $"{a1}.{c1.EncorchetaSiToca}={a2}.{c2.EncorchetaSiToca}").JoinAND
    End Function

    ''' <summary>
    ''' The business item of the catalog (or of its items, at any depth) whose name or guid is the
    ''' one given.
    ''' </summary>
    <Extension> Friend Function GetBusinessItemByNameOrGuid(cat As ICatalog, nameOrGuid As String) As IBusinessItem
        If cat Is Nothing OrElse nameOrGuid Is Nothing Then Return Nothing
        Dim buscado = nameOrGuid.SinCorchetes
        Return TodosLosItems(cat.Items).FirstOrDefault(Function(i) buscado.EsEquivalente(i.Name) OrElse buscado.EsEquivalente(i.Guid) OrElse (i.AlternativeGuids IsNot Nothing AndAlso i.AlternativeGuids.Any(Function(g) buscado.EsEquivalente(g))))
    End Function

    Private Function TodosLosItems(items As IEnumerable(Of IBusinessItem)) As IEnumerable(Of IBusinessItem)
        Return items.EmptyIfNull.SelectMany(Function(i) {i}.Concat(TodosLosItems(i.Items)))
    End Function

    ''' <summary>
    ''' How a business item is named in the code written: by guid (Add), by name (Remove), or by
    ''' name unless another item of the catalog has it (RemoveUnnecessary).
    ''' </summary>
    <Extension> Friend Function GuidName(item As IBusinessItem, tratamiento As TratamientoDeGuidsType) As String
        Select Case tratamiento
            Case TratamientoDeGuidsType.Add
                Return If(item.Guid, item.Name).EncorchetaSiToca
            Case TratamientoDeGuidsType.RemoveUnnecessary
                Dim repetido = item.Catalog IsNot Nothing AndAlso TodosLosItems(item.Catalog.Items).Count(Function(i) i.Name.EsEquivalente(item.Name)) > 1
                Return If(repetido AndAlso item.Guid IsNot Nothing, item.Guid, item.Name).EncorchetaSiToca
            Case Else
                Return item.Name.EncorchetaSiToca
        End Select
    End Function

    ''' <summary>
    ''' The variables the definition of the item uses.
    ''' </summary>
    <Extension> Public Function SqlVariables(item As IBusinessItem) As IEnumerable(Of String)
        Return If(item.Definition?.ToExpressionPropia?.SqlVariables, Enumerable.Empty(Of String))
    End Function

    ''' <summary>
    ''' The variables the filter of the table uses.
    ''' </summary>
    <Extension> Friend Function SqlVariables(table As ITable) As IEnumerable(Of String)
        Return If(table?.WhereClause?.ToExpressionPropia?.SqlVariables, Enumerable.Empty(Of String))
    End Function

    ''' <summary>
    ''' Whether the column is the year, quarter or month column of a time table.
    ''' </summary>
    <Extension> Friend Function EsCampoDeTablaDeTiempo(column As ITableColumn) As Boolean
        Dim t = column?.Table
        If t Is Nothing OrElse Not t.IsTimeTable Then Return False
        Return {t.YearColumn, t.QuarterColumn, t.MonthColumn}.Any(Function(c) c IsNot Nothing AndAlso c.EsEquivalente(column.Name))
    End Function

    ''' <summary>
    ''' alias.column of a table column.
    ''' </summary>
    <Extension> Public Function FullName(column As ITableColumn) As String
        If column.Table Is Nothing Then Return column.Name.EncorchetaSiToca
        Return $"{column.Table.TableAlias.EncorchetaSiToca}.{column.Name.EncorchetaSiToca}"
    End Function

    <Extension> Friend Function GetTableByAlias(cat As ICatalog, tableAlias As String) As ITable
        Dim buscado = tableAlias.SinCorchetes
        Return cat?.Tables.EmptyIfNull.FirstOrDefault(Function(t) buscado.EsEquivalente(t.TableAlias))
    End Function

    ''' <summary>
    ''' The tables of the catalog that no other table reaches.
    ''' </summary>
    <Extension> Public Function CentralTables(cat As ICatalog) As List(Of ITable)
        Dim tablas = cat.Tables.EmptyIfNull.ToList
        Return tablas.Where(Function(t) Not tablas.Any(Function(o) o IsNot t AndAlso o.ExistsJoinsTo(t))).ToList
    End Function

    ''' <summary>
    ''' The joins of the shortest path from a table to another (breadth first); empty when the
    ''' target is the table itself or can't be reached.
    ''' </summary>
    <Extension> Friend Function PathTo(desde As ITable, hasta As ITable) As List(Of IJoin)
        Dim previo As New Dictionary(Of ITable, IJoin)
        Dim pendientes As New Queue(Of ITable)
        pendientes.Enqueue(desde)
        Dim vistos As New HashSet(Of ITable) From {desde}
        While pendientes.Count > 0
            Dim actual = pendientes.Dequeue
            If actual Is hasta Then Exit While
            For Each j In desde.Catalog.JoinsFrom(actual)
                Dim siguiente = j.Table2
                If siguiente IsNot Nothing AndAlso vistos.Add(siguiente) Then
                    previo(siguiente) = j
                    pendientes.Enqueue(siguiente)
                End If
            Next
        End While
        Dim camino As New List(Of IJoin)
        If Not previo.ContainsKey(hasta) Then Return camino
        Dim t = hasta
        While t IsNot desde
            Dim j = previo(t)
            camino.Insert(0, j)
            t = j.Table1
        End While
        Return camino
    End Function

    <Extension> Friend Function ExistsJoinsTo(desde As ITable, hasta As ITable) As Boolean
        If desde Is hasta Then Return True
        If desde?.Catalog Is Nothing OrElse hasta Is Nothing Then Return False
        Return desde.PathTo(hasta).Count > 0
    End Function

    ''' <summary>
    ''' The tables a path from a table to another goes through, both ends aside.
    ''' </summary>
    <Extension> Friend Function IntermediateTablesTo(desde As ITable, hasta As ITable) As IEnumerable(Of ITable)
        Return desde.PathTo(hasta).Select(Function(j) j.Table2).Where(Function(t) t IsNot hasta).ToList
    End Function

    ''' <summary>
    ''' The join tree from a table that reaches the given tables (every reachable one when they
    ''' are the catalog's tables).
    ''' </summary>
    <Extension> Friend Function CreateDiagram(root As ITable, tablas As IEnumerable(Of ITable)) As Diagram
        Dim diagrama As New Diagram With {.Table = root}
        Dim nodos As New Dictionary(Of ITable, Diagram) From {{root, diagrama}}
        For Each t In tablas.EmptyIfNull.Distinct
            If t Is root OrElse root.Catalog Is Nothing Then Continue For
            Dim actual = diagrama
            For Each j In root.PathTo(t)
                Dim siguiente As Diagram = Nothing
                If Not nodos.TryGetValue(j.Table2, siguiente) Then
                    siguiente = New Diagram With {.Table = j.Table2, .Join = j, .Parent = actual}
                    actual.Paths.Add(siguiente)
                    nodos.Add(j.Table2, siguiente)
                End If
                actual = siguiente
            Next
        Next
        Return diagrama
    End Function

End Module

''' <summary>
''' The part of a select over a catalog that one central table answers: the indicators (measures)
''' that can be read from that table and the dimensions reachable from it, grouped by the
''' dimensions. A select with indicators of several central tables joins its atomic queries.
''' </summary>
Friend Class AtomicQuery
    Implements IAtomicQuery

    Private ReadOnly SelectStm As SelectStm
    Friend ReadOnly Indicadores As New List(Of Expression)
    Friend ReadOnly TablaCentral As ITable
    Public ReadOnly Property Name As String

    Sub New(indicador As Expression, selectStm As SelectStm)
        Me.SelectStm = selectStm
        Me.TablaCentral = TablaCentralDe(indicador)
        Me.Name = $"{selectStm.WithPrefix}Q{selectStm.AtomicQueries.Count + 1}"
        NuevaColumna(indicador)
    End Sub

    ''' <summary>
    ''' The central table of an indicator: the table of its fields that reaches all the others.
    ''' </summary>
    Private Shared Function TablaCentralDe(indicador As Expression) As ITable
        Dim tablas = indicador.Campos.Select(Function(c) c.Table).SkipNulls.Distinct.ToList
        Return tablas.FirstOrDefault(Function(t) tablas.All(Function(o) t.ExistsJoinsTo(o)))
    End Function

    Friend Sub NuevaColumna(indicador As Expression)
        If Not Indicadores.Contains(indicador) Then Indicadores.Add(indicador)
    End Sub

    ''' <summary>
    ''' An indicator belongs here when its fields are read from the same central table.
    ''' </summary>
    Friend Function EsCompatible(indicador As Expression) As Boolean
        Return TablaCentralDe(indicador) Is TablaCentral
    End Function

    ''' <summary>
    ''' The dimension columns of the select that can be reached from the central table.
    ''' </summary>
    Friend ReadOnly Property ColumnasDimension As List(Of Column)
        Get
            Return SelectStm.DimensionColumns.Where(Function(c) TablaCentral Is Nothing OrElse c.EsCompatibleCon(TablaCentral, Nothing)).ToList
        End Get
    End Property

    ''' <summary>
    ''' The columns of the select whose indicators are answered here.
    ''' </summary>
    Friend ReadOnly Property ColumnasIndicador As List(Of Column)
        Get
            Return SelectStm.NotCalculatedColumns.Where(Function(c) c.Expression.Indicadores.Any(Function(i) Indicadores.Contains(i))).ToList
        End Get
    End Property

    ''' <summary>
    ''' The tables the query reads: the central table and the tables of its columns.
    ''' </summary>
    Friend Function Tablas() As List(Of ITable)
        Dim lista As New List(Of ITable)
        If TablaCentral IsNot Nothing Then lista.Add(TablaCentral)
        lista.AddRange(ColumnasDimension.SelectMany(Function(c) c.Tablas))
        lista.AddRange(Indicadores.SelectMany(Function(i) i.Campos).Select(Function(c) c.Table))
        lista.AddRange(FiltrosAlcanzables.SelectMany(Function(f) f.Tablas))
        Return AgregaTablasAdicionales(lista.SkipNulls.Distinct.ToList)
    End Function

    ''' <summary>
    ''' Whether the central table reaches the table (it is the central table or joins lead to it).
    ''' </summary>
    Private Function Alcanza(t As ITable) As Boolean
        Return TablaCentral Is Nothing OrElse t Is TablaCentral OrElse TablaCentral.ExistsJoinsTo(t)
    End Function

    ''' <summary>
    ''' The dimensional filters of the select's WHERE (no measures in them) whose tables the central table
    ''' reaches: they restrict the rows this query aggregates. With OR between them, all or none.
    ''' </summary>
    Private ReadOnly Property FiltrosAlcanzables As List(Of Expression)
        Get
            Dim where = SelectStm.WhereStm()
            If where Is Nothing Then Return New List(Of Expression)
            Dim filtros = where.Items.Where(Function(i) i.IsDimensionalFilter).ToList
            Dim alcanzables = filtros.Where(Function(f) f.Tablas.All(Function(t) Alcanza(t))).ToList
            If where.UnionType = TiposUnionFiltros.AND OrElse alcanzables.Count = filtros.Count Then Return alcanzables
            Return New List(Of Expression)
        End Get
    End Property

    ''' <summary>
    ''' The tables plus the detail tables they name (the tables a table's rows depend on).
    ''' </summary>
    Friend Shared Function AgregaTablasAdicionales(tablas As IEnumerable(Of ITable)) As List(Of ITable)
        Dim lista = tablas.SkipNulls.Distinct.ToList
        For Each t In lista.ToList
            If t.DetailTableAlias.IsNullOrEmpty OrElse t.Catalog Is Nothing Then Continue For
            Dim detalle = t.Catalog.Tables.FirstOrDefault(Function(o) String.Equals(o.TableAlias, t.DetailTableAlias, StringComparison.OrdinalIgnoreCase))
            If detalle IsNot Nothing AndAlso Not lista.Contains(detalle) Then lista.Add(detalle)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' The diagram from the central table to the tables the query reads.
    ''' </summary>
    Friend Function Diagram() As Diagram
        If TablaCentral Is Nothing Then Return Nothing
        Return TablaCentral.CreateDiagram(Tablas)
    End Function

    ''' <summary>
    ''' SELECT dimensions, indicators FROM the central table and its joins, grouped by the
    ''' dimensions; named Name.
    ''' </summary>
    Friend Function SentenciaSQL(config As Config) As SentenciaSQL
        Dim cfg = config.Clone
        cfg.AtomicQuery = Me
        Dim dimensiones = ColumnasDimension
        Dim columnas = dimensiones.Concat(ColumnasIndicador).Distinct.Select(Function(c) c.SqlCode(cfg).SQL).ToList
        Dim sentencia As New SentenciaSelect(columnas)
        Dim diagrama = Diagram()
        If diagrama IsNot Nothing Then sentencia.ClausulaFrom = New ClausulaFrom(diagrama.Table, diagrama.AllJoins, cfg)
        Dim filtros = dimensiones.Select(Function(c) c.ClausulaWhereImplicita(cfg)).Where(Function(s) Not String.IsNullOrEmpty(s)).ToList
        Dim propios = FiltrosAlcanzables
        If propios.Count > 0 Then
            Dim codigos = propios.Select(Function(f) f.Code(cfg).SQL).ToList
            If SelectStm.WhereStm().UnionType = TiposUnionFiltros.AND Then filtros.AddRange(codigos) Else filtros.Add("(" & String.Join(" OR ", codigos) & ")")
        End If
        filtros.AddRange(Tablas.Where(Function(t) t.WhereClause IsNot Nothing).Select(Function(t) t.WhereClause.ApplyVariables(cfg.SqlVariables).ToSQL(cfg.ActualDialect)))
        If filtros.Count > 0 Then sentencia.ClausulasWhere = New ClausulaWhere(filtros)
        Dim grupos = dimensiones.Where(Function(c) c.IncluirEnGroupBy).Select(Function(c) c.Expression.Code(cfg).SQL).ToList
        If grupos.Count > 0 Then sentencia.ClausulaGroupBy = New ClausulaGroupBy(grupos)
        ' A select answered by this query alone filters its measures here (HAVING); with several atomic queries
        ' the joined result is filtered (SelectStm.ClausulasWhereEnComun). Calculated and QUALIFY items are
        ' applied later (SentenciaCalculada, SentenciaQualify).
        If Not SelectStm.HaySentenciaUnificadora Then
            Dim having As New List(Of String)
            Dim where = SelectStm.WhereStm()
            If where IsNot Nothing Then having.AddRange(where.SqlsHaving(cfg))
            If SelectStm.Having IsNot Nothing Then
                having.AddRange(SelectStm.Having.Items.Where(Function(i) Not i.EsCalculate AndAlso Not i.IsQualifyPredicate).Select(Function(i) i.Code(cfg).SQL))
            End If
            If having.Count > 0 Then sentencia.ClausulasHaving = New ClausulaHaving(having)
        End If
        Return New SentenciaSQL(Name, sentencia)
    End Function

#Region "IAtomicQuery"

    Public ReadOnly Property RenreVo As String Implements IAtomicQuery.RenreVo
        Get
            Return SQL
        End Get
    End Property

    Public ReadOnly Property SQL As String Implements IAtomicQuery.SQL
        Get
            Dim config As New Config With {.OutputType = CodeType.SQL, .Context = SelectStm.TranspileContext}
            Return SentenciaSQL(config).SQL(config)
        End Get
    End Property

    Public ReadOnly Property DimensionColumnNames As List(Of String) Implements IAtomicQuery.DimensionColumnNames
        Get
            Return ColumnasDimension.Select(Function(c) c.AliasName).ToList
        End Get
    End Property

    Public ReadOnly Property MeasureColumnNames As List(Of String) Implements IAtomicQuery.MeasureColumnNames
        Get
            Return ColumnasIndicador.Select(Function(c) c.AliasName).ToList
        End Get
    End Property

#End Region

End Class
