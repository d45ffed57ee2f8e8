''' <summary>
''' Deploys a whole catalog against a data source by running its sub-actions, and AllCode joins
''' their RenreVoCode text into one script. CreateActions yields the steps in a fixed order: each
''' real table followed by its non-primary indexes, then every foreign key, then column drops, then
''' views. Tables are taken in TableName order. Tables that are views or carry an alias are not
''' deployed as tables.
''' </summary>
Public Class DeployCatalogAction
    Inherits EngineAction

    Private ReadOnly DataSource As Sql.IDataSource
    Public ReadOnly Property Catalog As CommonCatalog

    Public Overrides Sub Invoke(engine As EngineContext)
        Me.SubActions.Execute(engine)
    End Sub

    Sub New(ByVal cat As CommonCatalog, ByVal ds As Sql.IDataSource)
        Me.Catalog = cat
        Me.DataSource = ds
    End Sub

    Public Function AllCode() As String
        Return Me.SubActions.Select(Function(action) CType(action, DeployCatalogStepAction)).Select(Function(action) action.RenreVoCode).JoinSpacedLines
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("Deploy DATABASE {0}", Me.DataSource.DatabaseName)
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        Dim tables = Me.Catalog.Tables.Select(Function(t) CType(t, CommonTable)).OrderBy(Function(t) t.TableName)
        Dim realTables = tables.Where(Function(t) Not t.IsView And Not t.HasAlias)
        Dim views = tables.Where(Function(t) t.IsView)

        For Each table In realTables
            Yield New DeployCatalogTableAction(table)

            For Each index In table.Indexes.EmptyIfNull.Where(Function(i) Not i.IsPrimary)
                Yield New DeployCatalogTableIndex(table, index)
            Next
        Next

        ' Foreign keys come only after every real table has been yielded, so a constraint never
        ' precedes a table it references within this catalog.
        For Each table In realTables
            For Each fk In table.ForeignKeys.EmptyIfNull
                Yield New DeployCatalogForeignKeyAction(table, fk)
            Next
        Next

        For Each table In realTables
            For Each columnName As String In table.ColumnsToDelete(Me.DataSource)
                Yield New DeployCatalogDropColumnAction(table, columnName)
            Next
        Next

        For Each view In views
            ' Views without RenreVoView are silently skipped.
            If view.RenreVoView IsNot Nothing Then
                Yield New DeployCatalogViewAction(view)
            End If
        Next
    End Function
End Class
