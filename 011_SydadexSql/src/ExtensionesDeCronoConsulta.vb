Imports Crono.Model.Elementos
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeCronoConsulta

    <Extension>
    Public Function ApplyVariables(consulta As ICronoConsulta, vars As IEnumerable(Of ISqlVariable), Optional dialect As SqlDialect = SqlDialect.SQLServer) As String

        ' Throws InvalidCastException when the query is not a ScriptNode.
        Return DirectCast(consulta, ScriptNode).ApplyVariables(vars, dialect)

    End Function

    <Extension>
    Public Function PredicateList(consulta As ICronoConsulta) As IEnumerable(Of IExpression)

        ' A Nothing query or no predicates gives an empty array, never Nothing.
        Dim predicates = consulta?.Predicates

        If predicates IsNot Nothing Then

            Return predicates.PredicateList

        End If

        Return New IExpression() {}

    End Function

    <Extension>
    Private Function ToSelectStm(consulta As ICronoConsulta) As SelectStm

        If TypeOf consulta Is UnionStatement Then

            Return TryCast(consulta, UnionStatement).SelectStatement

        End If

        Return TryCast(consulta, SelectStm)

    End Function



    ''' <summary>
    ''' Devuelve una sql para que funcione contra el motor dado
    ''' </summary>
    ''' <param name="consulta"></param>
    ''' <param name="engine"></param>
    ''' <returns></returns>
    <Extension>
    Public Function SchemaQuery(consulta As ICronoConsulta, engine As ISharedContext) As String

        Dim config As New Config With {.OnlySchema = True, .Context = engine}

        ' Remotes of every nested select are set up with the schema-only config before the code is
        ' generated. Replacements are applied after generation.
        consulta.Cast(Of ScriptNode).DescendientesTipo(Of SelectStm)().ToList.ForEach(Sub(s) s.IniRemotes(config))

        Return ((DirectCast(consulta, ScriptNode)).Code(config)).ToString.Replace(engine?.Replacements)

    End Function

    <Extension>
    Public Function CreateColumns(consulta As ICronoConsulta) As IEnumerable(Of IColumn)

        ' Every column must be a Column or the cast throws. ToList casts once, not on each
        ' enumeration.
        Return (From col In consulta.Columns Select DirectCast(col, Column)).ToList

    End Function

    <Extension>
    Public Function Diagram(query As ICronoConsulta) As IDiagram

        If TypeOf (query) Is SelectStm Then

            Return DirectCast(query, SelectStm).Diagram

        End If

        ' A union without a SelectStatement, or any other type, throws NotImplementedException.
        If TryCast(query, UnionStatement)?.SelectStatement IsNot Nothing Then

            Return DirectCast(query, UnionStatement).SelectStatement.Diagram

        End If

        Throw New NotImplementedException

    End Function

    ''' <summary>
    ''' Una lista con todas las consultas atómicas presentes en el query
    ''' </summary>
    ''' <param name="query"></param>
    ''' <returns></returns>
    <Extension>
    Public Function AtomicQueries(query As ICronoConsulta) As IEnumerable(Of IAtomicQuery)

        Return query.ToSelectStm.AtomicQueries

    End Function

    <Extension>
    Public Function AtomicDiagrams(query As ICronoConsulta) As IEnumerable(Of IDiagram)

        Return query.ToSelectStm.AtomicDiagrams

    End Function


    <Extension>
    Public Function IsCatalogQuery(query As ICronoConsulta) As Boolean

        Return query.CatalogName IsNot Nothing

    End Function

    ''' <summary>
    ''' Devuelve el nombre del catalogo al que apunta la consulta o Nothing si es un query comun
    ''' </summary>
    ''' <returns></returns>
    <Extension>
    Public Function CatalogName(query As ICronoConsulta) As String

        If TypeOf query Is SelectStm Then

            Return DirectCast(query, SelectStm).DatabaseName

        End If

        If TypeOf query Is UnionStatement Then

            Dim elements = DirectCast(query, UnionStatement).SelectItems.EmptyIfNull.ToList

            ' A union reports a catalog only when it has exactly one select item. Zero or several
            ' items give Nothing.
            If elements.Count = 1 Then

                Return elements.Single.DatabaseName

            End If

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Devuelve un <see cref="ICronoConsulta"/> nuevo generando a partir de una consulta dada.
    ''' Si el resultado de ToString genera una Consulta Renrevo válida.
    ''' Si la consulta original es un CronoConsulta se lo devuelve
    ''' </summary>
    ''' <param name="query"></param>
    ''' <returns></returns>
    <Extension>
    Friend Function TryToCronoConsultaPropia(consulta As ICronoConsulta) As ICronoConsulta

        Return consulta.TryToCronoConsultaPropia(consulta.Catalog)

    End Function

    ''' <summary>
    ''' Devuelve un <see cref="ICronoConsulta"/> nuevo generando a partir de una consulta dada.
    ''' Si el resultado de ToString genera una Consulta Renrevo válida.
    ''' Si la consulta original es un CronoConsulta se lo devuelve
    ''' </summary>
    ''' <param name="query"></param>
    ''' <returns></returns>
    <Extension>
    Friend Function TryToCronoConsultaPropia(consulta As ICronoConsulta, cat As ICatalog) As ICronoConsulta

        ' A ScriptNode is returned as is, without parsing, and cat is then ignored.
        If TypeOf consulta Is ScriptNode Then Return consulta

        Dim texto As String = consulta?.RenreVo

        ' Any parse failure, including Nothing text, returns Nothing instead of throwing.
        Try

            Return texto.ParseSingleSelect(cat)

        Catch ex As Exception

            Return Nothing

        End Try

    End Function


    ''' <summary>
    ''' Devuelve la unión de todas las instrucciones
    ''' </summary>
    ''' <returns></returns>
    <Extension>
    Public Function ToInstruction(query As ICronoConsulta) As IInstruccion

        If query Is Nothing Then

            Return Nothing

        End If

        If TypeOf query Is IInstruccion Then

            Return query

        End If

        ' A node whose parent is a union returns the whole union, not just this select.
        Dim cs = DirectCast(query.TryToCronoConsultaPropia, ScriptNode)

        If TypeOf cs.Padre Is UnionStatement Then

            Return DirectCast(cs.Padre, UnionStatement)

        End If

        ' Otherwise the RenreVo text is parsed again and the result goes through the same checks.
        Return query.RenreVo.ToCronoConsulta.ToInstruction

    End Function


    ''' <summary>
    ''' El query dado convertido a sql
    ''' </summary>
    ''' <param name="query"></param>
    ''' <param name="engine"></param>
    ''' <returns></returns>
    <Extension>
    Public Function Transpile(query As ICronoConsulta, engine As ISharedContext) As IEnumerable(Of String)

        Return query.ToInstruction.Transpile(engine)

    End Function

    <Extension>
    Friend Function AddPrimaryKeySql(query As ICronoConsulta, table As TableName, config As Config) As String

        ' The query must be a SelectStm, and a union here throws InvalidCastException.
        Dim pkColumns = DirectCast(query, SelectStm).PrimaryKeyColumns

        ' Without key columns this returns Nothing, and the definition lists then emit no key
        ' statement.
        If pkColumns.IsEmpty Then Return Nothing

        Dim pkName As String = table.PrimaryKeyName

        Dim cols As String = pkColumns.Select(Function(column) column.Name.EncorchetaSiToca).JoinComma

        ' Clustering comes from the first key column's definition only, and a missing definition
        ' counts as ClusteredType.None. If its description is empty, the double space left before
        ' the parenthesis is collapsed.
        Dim clusteredTypeSql As String = (pkColumns.First.ColumnDefinition?.PrimaryKeyConstraint?.ClusteredType).IfIsNull(ClusteredType.None).Value.DescriptionAttribute

        Dim tc As New TableConstraint(pkName, $"PRIMARY KEY {clusteredTypeSql} ({cols})".RemoveDoubleSpaces(" "))

        Return tc.AlterTableAdd(table, config)

    End Function

    ''' <summary>
    ''' Same as AddPrimaryKeySql, but the constraint is added only when it does not already exist.
    ''' </summary>
    <Extension>
    Friend Function AddPrimaryKeyIfNotExistsSql(query As ICronoConsulta, table As TableName, config As Config) As String

        Dim pkColumns = DirectCast(query, SelectStm).PrimaryKeyColumns

        If pkColumns.IsEmpty Then Return Nothing

        Dim pkName As String = table.PrimaryKeyName

        Dim cols As String = pkColumns.Select(Function(column) column.Name.EncorchetaSiToca).JoinComma

        Dim clusteredTypeSql As String = (pkColumns.First.ColumnDefinition?.PrimaryKeyConstraint?.ClusteredType).IfIsNull(ClusteredType.None).Value.DescriptionAttribute

        Dim tc As New TableConstraint(pkName, $"PRIMARY KEY {clusteredTypeSql} ({cols})".RemoveDoubleSpaces(" "))

        Return tc.AlterTableAddIfNotExists(table, config)

    End Function

    <Extension>
    Friend Function TryGetColumnNames(query As ICronoConsulta, config As Config) As IEnumerable(Of String)

        Try

            ' Any exception, or no concrete IRenreVoDynamic, gives Nothing, so callers must
            ' handle Nothing.
            Dim stm = If(TryCast(query, IStatement), query.RenreVo.ToStatements.FirstOrDefault)
            Return CurrentDomain.CreateConcreteType(Of IRenreVoDynamic)?.GetColumns(stm, Global.Sydadex.Sql.TranspileContext.Of(config.Context))?.Select(Function(c) c.Name).ToList

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Column definitions come first and the primary key last, so the key only names columns
    ''' already added.
    ''' </summary>
    <Extension>
    Friend Iterator Function AllDefinitionsSql(query As ICronoConsulta, table As TableName, config As Config) As IEnumerable(Of String)

        For Each columna As IColumn In query.Columns

            For Each x In columna.AllDefinitionsSql(table, config)

                Yield x

            Next

        Next

        Dim pk = query.AddPrimaryKeySql(table, config)

        If pk IsNot Nothing Then

            Yield pk

        End If

    End Function

    ''' <summary>
    ''' Same order as AllDefinitionsSql, using the if-not-exists form for each statement.
    ''' </summary>
    <Extension>
    Friend Iterator Function AllDefinitionsIfNotExistsSql(query As ICronoConsulta, table As TableName, config As Config) As IEnumerable(Of String)

        For Each columna As IColumn In query.Columns

            For Each x In columna.AllDefinitionsIfNotExistsSql(table, config)

                Yield x

            Next

        Next

        Dim pk = query.AddPrimaryKeyIfNotExistsSql(table, config)

        If pk IsNot Nothing Then

            Yield pk

        End If

    End Function

End Module
