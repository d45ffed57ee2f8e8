Public MustInherit Class InformationSchemaCronoView
    Implements ICronoView, MetadataDatabaseCronoView

    Public MustOverride Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo

    ''' <summary>
    ''' No column list is kept for these views.
    ''' </summary>
    Public Overridable ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' When the table name has a schema, INFORMATION_SCHEMA and sys references are qualified with
    ''' the leading name parts; with no schema the SQL is returned unchanged.
    ''' </summary>
    Friend Function AddDatabaseInfo(sql As String, tableIdentifier As TableName) As String
        Dim table = tableIdentifier
        Dim databaseName As String

        ' Agregar la base de datos en las apis de information_schema y de sys
        ' -------------------------------------------------------------------
        If table.Schema.IsNullOrEmpty = False Then
            ' Obtenemos los argumentos previos al último (la base de datos).
            Dim databaseRef As IIdentifier = table.Parts.AllButLast.Select(Function(part) part.EncorchetaSiToca).Join(".").ToIdentifier
            databaseName = databaseRef.Name ' "[DB-A]"
            For Each schema In {"INFORMATION_SCHEMA", "sys"}
                ' Only occurrences preceded by a space are rewritten, e.g. " sys.tables" becomes "
                ' <database>.sys.tables"; the same text after a newline or tab is left as is.
                sql = sql.ReplaceCaseInsensitive(String.Format(" {0}.", schema), String.Format(" {0}.{1}.", databaseRef.FullName, schema))
            Next
            ' A bare db_id() is pointed at the named database, so it no longer returns the current
            ' database.
            sql = sql.ReplaceCaseInsensitive("db_id()", String.Format("db_id({0})", CronoSerialize(databaseName)))
        End If
        Return sql
    End Function

End Class
