' Renders UPDATE STATISTICS for a table, with an optional index list and an optional WITH
' FULLSCAN. FullScanOption always renders its fixed text, and IndexNameList joins the names it
' holds.
Imports System.Text

Friend Class UpdateStatisticsStm
    Inherits SqlStm
    Private ReadOnly TableName As TableName
    Public Property IndexNames As IndexNameList
    Private ReadOnly FullScanOption As FullScanOption

    Public Sub New(tableName As TableName, indexNames As IndexNameList, fullscan As FullScanOption)
        MyBase.New(InstructionType.UpdateStatistics)
        Me.TableName = tableName
        Me.IndexNames = indexNames
        Me.FullScanOption = fullscan
    End Sub

    Friend Overrides Function Code(config As Config) As Sydadex.Sql.SqlString
        Dim sb As New StringBuilder
        sb.Append($"UPDATE STATISTICS {TableName.Code(config)}")
        If IndexNames IsNot Nothing Then
            ' The index list follows the table name directly in parentheses, with no space before
            ' it.
            sb.Append($"({IndexNames.Code(config)})")
        End If
        If FullScanOption IsNot Nothing Then
            sb.Append($" { FullScanOption.Code(config)}")
        End If

        Return sb.ToString
    End Function

End Class


Friend Class FullScanOption
    Inherits ScriptNode

    Friend Overrides Function Code(config As Config) As Sydadex.Sql.SqlString
        Return "WITH FULLSCAN"
    End Function
End Class


Friend Class IndexNameList
    Inherits ScriptNodeList(Of IndexName)

    Public Sub New(item As IndexName)
        MyBase.New(item)
    End Sub

    Friend Overrides Function Code(config As Config) As Sydadex.Sql.SqlString
        ' Names are joined with bare commas and no spaces, so indexes a and b give "a,b".
        Return String.Join(",", Items.Select(Function(c) c.Code(config)))
    End Function
End Class
