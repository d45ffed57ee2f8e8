' Helpers for WPF elements. They reach the main window and its view model through the running
' application, open files or statements in the editor at an optional line, and build context-menu
' commands for an identifier. A name the project knows as a statement gets that statement's own
' commands. A dotted name it does not know gets generic SQL commands to show, count, inspect or
' drop the object. Each command creates its execution handler from the options only when it runs.
Imports System.Windows
Imports System.Windows.Media
Imports ValmeZo
Imports Sydadex.Sql
Imports Sydadex.Etl.View
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View

Friend Module ExtensionesDeTabla

    <Runtime.CompilerServices.Extension>
    Public Function MainWindow(ele As FrameworkElement) As View.MainWindow
        ' The element argument is not read; the result is Nothing when there is no application or
        ' its main window is not a View.MainWindow, but CType throws if the current application is
        ' not this Application class.
        Return TryCast(CType(SydadexApplication.Current, Application)?.MainWindow, View.MainWindow)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MainViewModel(ele As FrameworkElement) As MainViewModel
        Return MainWindow(ele)?.MainViewModel
    End Function

    <Runtime.CompilerServices.Extension>
    Friend Sub AbrirEnEditor(desde As FrameworkElement, instruccion As StatementInfo)
        If instruccion IsNot Nothing Then
            ' When TextPosition is Nothing the line number is Nothing too, and the file opens
            ' without a target line.
            AbrirEnEditor(desde, instruccion.SydadexFile, instruccion.TextPosition?.LineNumber)
        End If
    End Sub

    <Runtime.CompilerServices.Extension>
    Friend Sub AbrirEnEditor(desde As FrameworkElement, file As IO.FileInfo)
        AbrirEnEditor(desde, file, Nothing)
    End Sub

    <Runtime.CompilerServices.Extension>
    Friend Sub AbrirEnEditor(desde As FrameworkElement, file As SydadexFile)
        AbrirEnEditor(desde, file, Nothing)
    End Sub


    <Runtime.CompilerServices.Extension>
    Friend Sub AbrirEnEditor(desde As FrameworkElement, file As SydadexFile, numLinea As Integer?)
        ' The main window must exist, because MainViewModel returns Nothing without it and the
        ' call is then made on Nothing.
        MainViewModel(desde).AbrirFichero(file, numLinea)
    End Sub

    <Runtime.CompilerServices.Extension>
    Friend Sub AbrirEnEditor(desde As FrameworkElement, file As System.IO.FileInfo, numLinea As Integer?)
        MainViewModel(desde).AbrirFichero(file, numLinea)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub AddDefaultInstructionCommandsToPopUp(desde As FrameworkElement, executionOptions As ProjectExecutionOptions, popUp As DevExpress.Xpf.Bars.PopupMenu, idText As String)
        ' The commands become DevExpress bar items appended to the popup's existing items.
        popUp.Items.AddRange(DXFunctions.CreateBarItems(CreateDefaultInstructionCommands(desde, executionOptions, idText)))
    End Sub

    ''' <summary>
    ''' Crea los comandos para visualizar/ejecutar los objetos que corresponda al identificador <paramref name="identifierText"/>
    ''' </summary>
    '''<param name="identifierText">Identificador que puede hacer referencia bien a un objeto de ETL/PIPE o de SQL</param>
    <Runtime.CompilerServices.Extension>
    Public Function CreateDefaultInstructionCommands(from As FrameworkElement, executionOptions As ProjectExecutionOptions, identifierText As String) As IEnumerable(Of Comando)

        Dim instr = executionOptions.Project.FindStatementByName(identifierText)
        ' Both ETL/PIPE objects or SQL STORED PROCEDURES
        If instr IsNot Nothing Then
            Return instr.Comandos(executionOptions)
        Else
            ' For example, an unknown "schema.table" gets the SQL object commands, while an
            ' unknown "table" with no dot, or an empty text, gets none.
            If Not identifierText.IsNullOrEmpty AndAlso identifierText.Contains(".") Then
                Return from.CreateDefaultTextCommands(executionOptions, identifierText)
            End If
        End If

        ' An empty array means the caller can always enumerate the result.
        Return {}

    End Function

    Private Function ExecuteQueryCommand(executionOptions As ProjectExecutionOptions, titulo As String, sql As String, Optional icon As Imaging.BitmapImage = Nothing)

        ' The handler is created inside the lambda, so it is built from the options each time the
        ' command runs, not when the menu is built.
        Return New Comando(titulo, Sub() executionOptions.CreateExecutionHandler.ExecuteQuery(sql)) With {.Icono = icon}

    End Function

    Private Function ExecuteNonQueryCommand(executionOptions As ProjectExecutionOptions, titulo As String, sql As String)

        Return New Comando(titulo, Sub() executionOptions.CreateExecutionHandler.ExecuteNonQuery(sql))

    End Function

    ''' <summary>
    ''' Crea los comandos para visualizar/ejecutar objetos SQL (tablas o vistas)
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Iterator Function CreateDefaultTextCommands(from As FrameworkElement, executionOptions As ProjectExecutionOptions, text As String) As IEnumerable(Of Comando)

        ' The parsed identifier drives the query commands, while the drop commands below format
        ' the raw text.
        Dim id As IIdentifier = text.ToIdentifier

        Yield ExecuteQueryCommand(executionOptions, ValmeZo.Language.Literals.ShowValues, id.SelectAllSql(Nothing), Recursos.BitmapImage("/Resources/img/16x16/view.png"))
        Yield ExecuteQueryCommand(executionOptions, ValmeZo.Language.Literals.ShowValuesParenthesesOnlyThousandRows, id.SelectTopSql(1000, Nothing), Recursos.BitmapImage("/Resources/img/16x16/view.png"))
        Yield ExecuteQueryCommand(executionOptions, ValmeZo.Language.Literals.CountValues, id.SelectCountSql())
        Yield New Comando(ValmeZo.Language.Literals.ShowStatistics, Sub() executionOptions.CreateExecutionHandler.ShowStatistics(New PanelDataTableStatisticsOptions With {.TableName = id.FullName})) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/document_pulse.png")}
        Yield Nothing
        ' All three drops are offered whatever kind of object the name refers to, and the Nothing
        ' entry above separates them from the read-only commands.
        Yield ExecuteNonQueryCommand(executionOptions, "DROP TABLE", String.Format(ValmeZo.Language.Literals.DropTableParameter, text))
        Yield ExecuteNonQueryCommand(executionOptions, "DROP VIEW", String.Format(ValmeZo.Language.Literals.DropViewParameter, text))
        Yield ExecuteNonQueryCommand(executionOptions, "DROP PROCEDURE", String.Format(ValmeZo.Language.Literals.DropProcedureParameter, text))

    End Function



End Module

End Namespace
