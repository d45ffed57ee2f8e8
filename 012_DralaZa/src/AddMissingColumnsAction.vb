' Creates the load target table, or adds columns to it, from the column metadata of the load
' source's query, leaving the SQL text itself to CreateTableBuilder. Invoke runs the returned
' statement only when one is produced. The public SqlAlterTable opens its own connection on the
' given data source, and the private overload picks the statement kind from the load statement's
' flags.
Imports ValmeZo
Imports Sydadex.Sql

Public Class AddMissingColumnsAction
    Inherits EngineAction

    Public Sub New(LoadStm As IEtlStatement)
        Me.LoadStm = LoadStm
    End Sub

    Private LoadStm As IEtlStatement

    Overrides Sub Invoke(engine As EngineContext)
        Dim sql As String = SqlAlterTable(engine.Connection, engine)
        If sql IsNot Nothing Then
            ExecuteNonQuery(sql, engine)
        End If
    End Sub

    Function SqlAlterTable(ds As IDataSource, engine As EngineContext) As String
        ' The null-conditional gives Nothing when the source has no query, so no schema is read
        ' and no SQL results.
        Dim sqlMaxFilasOrigen = LoadStm.Source.Query?.SchemaQuery(engine)
        If sqlMaxFilasOrigen IsNot Nothing And ds IsNot Nothing Then
            Using connection = ds.CreateDbConnection
                Using cmd = connection.CreateDbCommand(sqlMaxFilasOrigen)
                    ' SchemaOnly returns column metadata without fetching any rows.
                    Using rdr = cmd.ExecuteReader(CommandBehavior.SchemaOnly)
                        Return SqlAlterTable(rdr)
                    End Using
                End Using
            End Using
        End If
        Return Nothing
    End Function

    Private Function SqlAlterTable(reader As System.Data.Common.DbDataReader) As String
        Dim CreateTableInformation As CreateOrTableTableInformation
        Dim ctt As CreateOrTableTableType
        ' AddCreateTable wins when several flags are set; with none of the three set, Nothing is
        ' returned and Invoke executes nothing.
        If LoadStm.AddCreateTable Then
            ctt = CreateOrTableTableType.CreateOrAlterTable
        ElseIf LoadStm.AddBusinessKey Or LoadStm.AddColumns Then
            ctt = CreateOrTableTableType.AlterTable
        Else
            Return Nothing
        End If
        CreateTableInformation = New CreateOrTableTableInformation(ctt, LoadStm)
        Return CreateTableBuilder.GetCreateTable(reader, CreateTableInformation)
    End Function

End Class
