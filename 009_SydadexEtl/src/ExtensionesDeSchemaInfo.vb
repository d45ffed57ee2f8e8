' Works with schema tables. Reading the table list shows any failure to the user and then returns
' Nothing. Dropping tables uses the project's execution handler for the given data source.
Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Etl.View
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl
Public Module ExtensionesDeSchemaInfo

    <Extension> Public Sub DropTables(schema As SchemaInfo, p As Proyecto, ds As IDataSource)
        If ds IsNot Nothing Then
            ' Does nothing without a data source; the tables come from TryGetTables, so a failed
            ' read passes Nothing on.
            p.ExecutionHandler(ds).DropTables(schema.TryGetTables)
        End If
    End Sub

    <Extension> Public Function TryGetTables(schema As SchemaInfo) As IEnumerable(Of TableInfo)
        ' A null schema quietly gives Nothing. A failure while reading is shown in a message box
        ' with the schema name and is not rethrown.
        If schema IsNot Nothing Then
            Try
                Return schema.Tables
            Catch ex As Exception
                UserInteraction.Box(String.Format(Literals.ItWasNotPossibleToObtainTheTableListOfTheSchemaParameter, schema.SchemaName), ex)
            End Try
        End If
        Return Nothing
    End Function

End Module
End Namespace
