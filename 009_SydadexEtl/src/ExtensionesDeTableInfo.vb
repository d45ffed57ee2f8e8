' Reads a table's columns. A failure is shown to the user instead of being thrown, and the result
' is Nothing.
Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Etl.View
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl
Public Module ExtensionesDeTableInfo
    <Extension> Public Function TryGetColumns(table As TableInfo) As IEnumerable(Of ColumnInfo)
        ' A null table quietly gives Nothing; an exception shows the full table name and is then
        ' swallowed.
        If table IsNot Nothing Then
            Try
                Return table.Columns
            Catch ex As Exception
                UserInteraction.Box(String.Format(Literals.ItWasNotPossibleToObtainTheColumnListOfTableParameter, table.FullTableName), ex)
            End Try
        End If
        Return Nothing
    End Function
End Module
End Namespace
