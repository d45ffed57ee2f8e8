Partial Friend Class TableFilteredResultSet

    ''' <summary>
    ''' The view class a crono view name stands for (crono.tables, crono$tables or sydadex.tables: the ICronoView whose
    ''' NameAttribute is crono$tables, else Sydadex$tables), among the views of every loaded assembly (ValmeZo's before Sydadex.Sql's shorter copies);
    ''' Nothing for any other table. Names of the fixed list (CronoViewNames) keep their own scripts (GetSql).
    ''' </summary>
    Friend Function CronoViewType() As Type
        Dim id = Me.TableIdentifier
        If id Is Nothing Then Return Nothing
        ' Each part without its brackets: SelectAllSql writes crono.[tables] (dralaza3).
        Dim key = If(id.Schema.IsNullOrEmpty, id.Name?.SinCorchetes, $"{id.Schema.SinCorchetes}${id.Name?.SinCorchetes}")
        If key Is Nothing OrElse Not key.Contains("$") Then Return Nothing
        If id.Schema.IsNullOrEmpty AndAlso CronoViewNames.Contains(id.Name) Then Return Nothing
        ' The views are named crono$x or Sydadex$x (the files write either schema for the same view: sydadex.indexes).
        Dim parts = key.SinCorchetes.Split("$"c)
        Dim keys = {key.SinCorchetes}
        If {"crono", "sydadex"}.Contains(parts.First.ToLowerInvariant) Then keys = {key.SinCorchetes, "crono$" & parts.Last, "sydadex$" & parts.Last}
        For Each k In keys
            Dim found = GetType(ICronoView).ConcreteTypes.
                Where(Function(t) String.Equals(t.GetName, k, StringComparison.OrdinalIgnoreCase)).
                OrderBy(Function(t) If(t.Assembly Is GetType(ICronoView).Assembly, 1, 0)).FirstOrDefault
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The SQL of the view: its RenreVo for this context (dialect, connection) transpiled, as a table in parentheses.
    ''' </summary>
    Private Function CronoViewSql(viewType As Type, config As Config) As SqlString
        Dim view = CType(Activator.CreateInstance(viewType), ICronoView)
        Dim context = Global.Sydadex.Sql.TranspileContext.Of(config.Context)
        Dim renreVo = view.RenreVo(context)
        Return renreVo.Transpile(config.Context).JoinSpacedLines.Entreparentesis
    End Function

End Class
