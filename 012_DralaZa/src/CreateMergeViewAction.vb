' Builds one CREATE OR REPLACE VIEW statement in the target schema for each source table name
' loaded by the set's XML bulk sub-actions. Each view combines, with UNION ALL, one subquery per
' loaded target table, and every row is tagged with the directory and file it came from. Each
' statement is written to a temp file. The statements are executed only after all of them are
' built.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO
Imports System.Text

''' <summary>
''' Crea una vista 
''' </summary>
Class CreateMergeViewAction
    Inherits EngineAction
    ''' <summary>
    ''' Conjunto de ficheros que se van integrarse en destino
    ''' </summary>
    Public Property BulkXmlSetAction As BulkXmlSetAction

    ''' <summary>
    ''' Crea una vista
    ''' </summary>
    Public Sub New(setAction As BulkXmlSetAction)
        BulkXmlSetAction = setAction
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim connection = BulkXmlSetAction.Connection(engine).IfIsNull(engine.Connection)

        Dim actions = BulkXmlSetAction.SubActions.Where(Function(i) TypeOf i Is BulkXmlAction).Select(Function(i) CType(i, BulkXmlAction)).ToList()

        Dim datos = actions.SelectMany(Function(b) b.LoadedTables).ToList()
        ' Every loaded table sharing a SourceTableName goes into the same view: two XML files that
        ' each load "Clientes" give one view, TargetSchema.Clientes, with two subqueries.
        Dim grupos = datos.GroupBy(Function(bulk) bulk.SourceTableName, Function(tableName, a) New With {.tableName = tableName, .tableGroup = a}).ToList()

        Dim views = New List(Of String)()

        For Each g In grupos
            Dim sql As New StringBuilder()
            Dim view As String = $"{BulkXmlSetAction.TargetSchema}.{g.tableName}"

            sql.AppendLine($"CREATE OR REPLACE VIEW {view}")
            sql.AppendLine("COMBINE WITH UNION ALL")


            Dim queryes As New List(Of String)

            For Each bulk As BulkDataTableAction In g.tableGroup
                ' Single throws unless exactly one XML action owns this loaded table.
                Dim xmlAction = actions.Single(Function(b) b.LoadedTables.Contains(bulk))
                Dim sourceDirectory = BulkXmlSetAction.Directory.RelativePath(xmlAction.File.Directory).TrimEnd("\"c)
                Dim sourceFile As String = xmlAction.File.Name


                Dim whatTable As String = bulk.TargetTable.FullName.DividePorPuntosConsiderandoCorchetes().Last().EncorchetaSiToca
                Dim fromTable = bulk.TargetTable
                Dim columns As List(Of String) = bulk.Columns.Select(Function(s) s.EncorchetaSiToca).ToList()


                ' Single quotes are doubled so the names stay valid SQL literals, for example
                ' O'Brien.xml becomes 'O''Brien.xml'. These two literal columns always come before
                ' the table's own columns.
                columns.Insert(0, $"'{sourceDirectory.Replace("'", "''")}' SourceDirectory")
                columns.Insert(1, $"'{sourceFile.Replace("'", "''")}' SourceFile")

                Dim columns_list As String = String.Join(",", columns)
                queryes.Add($"{whatTable} AS (SELECT {columns_list} FROM {fromTable})".Tabulado())
            Next

            ' The subqueries are joined with a comma and a line break.
            sql.Append(String.Join("," & vbCrLf, queryes))

            Dim create_view As String = sql.ToString()

            Call New CronoLogger(engine).WriteInTempFile(create_view, engine) ' (mended: Logger has no WriteInTempFile; CronoLogger has it, with this engine)
            views.Add(create_view)

        Next

        ' The views are executed in group order, all on the same connection.
        For Each view In views
            Logger.WriteLine(Language.Literals.ViewCreation)
            ExecuteNonQuery(connection, view, engine)
        Next

    End Sub


End Class
