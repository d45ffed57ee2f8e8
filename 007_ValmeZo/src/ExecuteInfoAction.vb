' Turns an info statement into a read-only data panel on the engine's first catalog and runs it.
' The panel's active table can then be read.
Imports Sydadex.Sql

Public Class ExecuteInfoAction
    Inherits EngineAction

    Public Property Panel As DataPanel

    Private ReadOnly InfoStatement As InfoStatement

    Public Sub New(info As InfoStatement)
        InfoStatement = info
    End Sub

    Public Overloads Overrides Sub Invoke(engine As EngineContext)
        Dim p As New MarkdownPanel(InfoStatement)
        Me.Panel = p.ToDataPanel(engine.FirstCatalog())
        Me.Panel.Dashboard.IsReadOnly = True
        ' Blocks until the panel's query has finished, so GetDataTable, called after Invoke, sees
        ' the finished table.
        Me.Panel.ExcuteAsync.Wait()
    End Sub

    Public Function GetDataTable() As DataTable
        Return Me.Panel.DataTableActivo
    End Function
End Class
