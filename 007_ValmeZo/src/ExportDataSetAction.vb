' Exports tables of a data source to a file. The selected tables are read one by one into a single
' DataSet, which is then saved to Output. The Connection property is used when set; otherwise the
' engine's connection is used.
Imports Sydadex.Sql
Imports System.IO
Imports System.Data
<SDL("EXPORT DATASET")>
<Category("Bulk")>
Public Class ExportDataSetAction
    Inherits EngineAction

    Public Property Connection As IDataSource
    Public Property Output As FileInfo
    ''' <summary>
    ''' Tablas a incluir
    ''' </summary>
    Public Property IncludeTables As IEnumerable(Of String)
    Public Property ExcludeTables As IEnumerable(Of String)

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Checked before any table is read, so a missing destination fails without touching the
        ' database.
        If Output Is Nothing Then
            Throw New SydadexException(Language.Literals.TheDestinationFileOutputMustBeDefined)
        End If
        Dim ds As New DataSet
        Dim conn = Me.Connection
        If conn Is Nothing Then
            conn = engine.Connection
        End If

        For Each table In Tables(conn).ToList
            Logger.WriteLine(String.Format(Language.Literals.ReadingParameter, table.FullTableName))
            Dim tabla = ReadTable(table, engine, conn)
            ds.Tables.Add(tabla)
        Next table
        Output.SaveDataset(ds)
    End Sub

    Private Function ReadTable(table As TableInfo, engine As EngineContext, conn As IDataSource) As DataTable
        Return conn.IfIsNull(engine.Connection).ReadTable(table.FullTableName)
    End Function

    ''' <summary>
    ''' Exclusion takes precedence and matches TableName, while inclusion matches FullTableName, and
    ''' an empty include list admits every table. For example, with no IncludeTables and
    ''' ExcludeTables {"Log"}, every table named Log is skipped and the rest are exported.
    ''' </summary>
    Private Iterator Function Tables(connection As IDataSource) As IEnumerable(Of TableInfo)
        Dim excluir As New StringList
        Dim include As New StringList
        If IncludeTables IsNot Nothing Then
            include.AddRange(IncludeTables)
        End If
        If ExcludeTables IsNot Nothing Then
            excluir.AddRange(ExcludeTables)
        End If

        For Each table In connection.GetTablesInfo()
            If excluir.Contains(table.TableName) OrElse Not (include.Count = 0 Or include.Contains(table.FullTableName)) Then
                Continue For
            End If
            Yield table
        Next
    End Function
End Class
