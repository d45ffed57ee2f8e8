Imports System.Runtime.CompilerServices

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' What the ETL editor offers on a statement of the project (a table, view, procedure...): opening it
    ''' in the editor and its context-menu commands.
    ''' </summary>
    Public Module ExtensionesDeStatementInfo

        ''' <summary>
        ''' Opens the statement's file in the main window's editor, at the statement's line.
        ''' </summary>
        <Extension>
        Public Sub OpenInEditor(statement As StatementInfo)
            If statement Is Nothing Then Return
            Dim mw = TryCast(System.Windows.Application.Current?.MainWindow, MainWindow)
            mw?.MainViewModel.AbrirFichero(statement.SydadexFile, statement.TextPosition?.LineNumber)
        End Sub

        <Extension>
        Public Function Comandos(statement As StatementInfo) As IEnumerable(Of Comando)
            Return Comandos(statement, statement.Project.DefaultExecutionOptions)
        End Function

        ''' <summary>
        ''' The commands of a statement shown from another element (a diagram node): the same as the
        ''' statement's own, with the project's default execution options.
        ''' </summary>
        <Extension>
        Public Function Comandos(statement As StatementInfo, from As Object) As IEnumerable(Of Comando)
            Return Comandos(statement)
        End Function

        ''' <summary>
        ''' Go to definition first, then the commands of its instruction (execute, drop, select...), and for
        ''' a table its diagram.
        ''' </summary>
        <Extension>
        Public Iterator Function Comandos(statement As StatementInfo, executionOptions As ProjectExecutionOptions) As IEnumerable(Of Comando)
            Yield New Comando(Literals.GoToDefinition, Sub() OpenInEditor(statement)) With {.Id = Application.OpenInEditorCommandId}
            Dim instruction = TryCast(statement.Instruccion, IInstruccion)
            If instruction IsNot Nothing Then
                For Each c In instruction.Commands(statement.Project)
                    Yield c
                Next
            End If
            If TypeOf statement Is TableStatementInfo Then
                Yield New Comando(Literals.Diagram, Sub() PanelTableDiagram.Show(DirectCast(statement, TableStatementInfo), executionOptions))
            End If
        End Function

    End Module

End Namespace
