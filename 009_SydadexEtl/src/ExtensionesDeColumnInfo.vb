' Builds context-menu commands for a database column: show its long description, list its values,
' and drop it. Listing values and dropping both run through a ProjectExecutionHandler built for
' the given data source by the ExecutionHandler extensions on Proyecto. Commands yields the three
' in menu order and takes the drop's completion callback.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports Sydadex.Etl.View

Namespace Sydadex.Etl
Public Module ExtensionesDeColumnInfo

    <Runtime.CompilerServices.Extension>
    Public Function ShowDescriptionCommand(column As ColumnInfo, p As Proyecto) As Comando
        Return New Comando(ValmeZo.Language.Literals.Properties, Sub() PanelTexto.Show(ValmeZo.Language.Literals.Column, column.LongDescription()))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function DropCommand(column As ColumnInfo, p As Proyecto, ds As IDataSource, onComplete As Action(Of ExecutionStatus)) As Comando

        Return New Comando(ValmeZo.Language.Literals.Delete, Sub() DropColumn(column, p, ds, onComplete)) With {
            .Icono = Recursos.BitmapImage("/Resources/img/32x32/delete2.png")
        }
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub DropColumn(column As ColumnInfo, p As Proyecto, ds As IDataSource, onComplete As Action(Of ExecutionStatus))
        ' This is the data-source overload, so the options get False as their second argument and
        ' carry both ds and onComplete into the interactive drop action.
        ExecutionHandler(p, ds, onComplete).ExecuteInteractive(New DropTableColumnAction(column))

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function ShowValuesCommand(column As ColumnInfo, p As Proyecto, ds As IDataSource) As Comando
        Return New Comando(ValmeZo.Language.Literals.ShowValues, Sub() ShowValues(column, p, ds))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub ShowValues(column As ColumnInfo, p As Proyecto, ds As IDataSource)
        Dim exeHandler = ExecutionHandler(p, ds)
        ' The values panel opens only when the handler reports it can execute; otherwise nothing
        ' is shown.
        If exeHandler.CheckAndNotifyCanExecute Then
            PanelFieldValues.Show(column.ColumnName, column.Table.FullTableName, exeHandler.CreateEngineContext)
        End If
    End Sub

    <Runtime.CompilerServices.Extension>
    Iterator Public Function Commands(column As ColumnInfo, p As Proyecto, ds As IDataSource, onDropColumnComplete As Action(Of ExecutionStatus)) As IEnumerable(Of Comando)
        ' The yield order is the menu order, with the destructive drop last.
        Yield column.ShowDescriptionCommand(p)
        Yield column.ShowValuesCommand(p, ds)
        Yield column.DropCommand(p, ds, onDropColumnComplete)
    End Function

End Module
End Namespace
