' Runs ETL project actions against a database and opens the panels that drive them.
' ProjectExecutionOptions gathers the project, an optional explicit data source, a completion
' callback and a flag. CreateExecutionHandler turns those options into a ProjectExecutionHandler.
' Every action first calls CheckAndNotifyCanExecute, which decides between the project's current
' connection and the explicit data source. Each drop operation follows the same sequence: fetch
' metadata through TryGet methods that show a message and return Nothing on failure, let the user
' pick items in a selection panel, then pass an action to ExecuteInteractive.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports Sydadex.Etl.View

Namespace Sydadex.Etl
    Public Class ProjectExecutionOptions
        Public Property DataSource As IDataSource
        Public Property Project As Proyecto
        Public Property OnCompleteAction As Action(Of ExecutionStatus)
        ''' <summary>
        ''' When True, the project's current connection is used and DataSource is ignored. When
        ''' False, DataSource must be set.
        ''' </summary>
        Public Property UseCurrentConnection As Boolean

        Public Sub New(p As Proyecto, useCurrentConnection As Boolean)
            Me.Project = p
            Me.UseCurrentConnection = useCurrentConnection
        End Sub

        ''' <summary>
        ''' The handler copies these values when it is constructed, so later changes to the options
        ''' do not reach it.
        ''' </summary>
        Public Function CreateExecutionHandler() As ProjectExecutionHandler
            Return New ProjectExecutionHandler(Me)
        End Function

    End Class

    Public Class ProjectExecutionHandler
        Private ReadOnly Property Project As Proyecto
        Private ReadOnly Property DataSource As IDataSource
        Private ReadOnly Property UseCurrentConnection As Boolean
        ''' <summary>
        ''' This callback is passed to the execution panel and is called with the final
        ''' ExecutionStatus.
        ''' </summary>
        Private ReadOnly OnCompleteAction As Action(Of ExecutionStatus)

        Public Sub New(options As ProjectExecutionOptions)
            Me.Project = options.Project
            Me.UseCurrentConnection = options.UseCurrentConnection
            Me.OnCompleteAction = options.OnCompleteAction
            Me.DataSource = options.DataSource
        End Sub

        ''' <summary>
        ''' Shows a message and returns False when the chosen source is missing. With the flag set,
        ''' a Nothing current connection fails the check even if DataSource is set.
        ''' </summary>
        Public Function CheckAndNotifyCanExecute() As Boolean
            If UseCurrentConnection Then
                If Project.CurrentConnection Is Nothing Then
                    UserInteraction.BoxError(Literals.AConnectionMustBeSelected)
                    Return False
                End If
            ElseIf DataSource Is Nothing Then
                UserInteraction.Box(Literals.DataSourceIsNotInformed)
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Picks the same source that CheckAndNotifyCanExecute validated, so callers should run the
        ''' check first.
        ''' </summary>
        Friend Function CurrentDataSource() As IDataSource
            If UseCurrentConnection Then Return Project.CurrentConnection Else Return DataSource
        End Function

        ''' <summary>
        ''' Builds the engine context from the current connection, or from the explicit data source
        ''' when the flag is off.
        ''' </summary>
        Public Function CreateEngineContext() As EngineContext
            If UseCurrentConnection Then Return Project.CreateEngineContext() Else Return Project.CreateEngineContext(Me.DataSource)
        End Function

        Private Function Transpile(renreVo As String) As IEnumerable(Of String)
            Return Project.Transpile(renreVo, UseCurrentConnection, Me.DataSource)
        End Function

        ''' <summary>
        ''' Nothing opens unless the check passes. The action then runs inside PanelEjecucion with a
        ''' fresh engine context.
        ''' </summary>
        Public Sub ExecuteInteractive(action As EngineAction)
            If Not CheckAndNotifyCanExecute() Then Return
            Dim engineContext As EngineContext = CreateEngineContext()
            PanelEjecucion.Show(action, engineContext, OnCompleteAction)
        End Sub

        Public Sub ExecuteNonQuery(renreVo As String)
            ' Transpile runs before the execution check. If it throws, the method ends before any
            ' panel opens.
            Transpile(renreVo)
            If Not CheckAndNotifyCanExecute() Then Return
            Dim executeCommandAction As New ExecuteSydadexEtlCodeAction(renreVo, Nothing)
            ExecuteInteractive(executeCommandAction)
        End Sub

        Public Sub ExecuteQuery(renreVo As String)
            ' ToList enumerates the whole transpiled sequence, so lazily produced output is fully
            ' generated before the values panel is shown.
            Transpile(renreVo).ToList()
            If Not CheckAndNotifyCanExecute() Then Return
            PanelValores.Show(New PanelValuesOptions With {
                .EngineContext = CreateEngineContext(),
                .RenreVo = renreVo})
        End Sub

        ''' <summary>
        ''' Sets the engine context on the caller's options object before the statistics dialog
        ''' opens.
        ''' </summary>
        Public Sub ShowStatistics(options As PanelDataTableStatisticsOptions)
            If Not CheckAndNotifyCanExecute() Then Return
            options.EngineContext = CreateEngineContext()
            Paneles.PanelDataTableStatistics.ShowDialog(options)
        End Sub

        ''' <summary>
        ''' Elimina el conjunto de tablas seleccionadas de la base de datos en el servidor
        ''' </summary>
        Public Sub DropTables()
            ' TryGetAllTablesInfo returns Nothing after showing a message when listing fails, and
            ' in that case nothing is dropped.
            If Not CheckAndNotifyCanExecute() Then Exit Sub
            Dim availableTables = Me.TryGetAllTablesInfo()
            If availableTables IsNot Nothing Then
                DropTables(availableTables)
            End If
        End Sub

        ''' <summary>
        ''' Elimina el conjunto de tablas indicado de la base de datos en el servidor 
        ''' </summary>
        ''' <param name="tables">Conjunto de tablas susceptibles de ser eliminadas</param>
        Public Sub DropTables(tables As IEnumerable(Of TableInfo))
            ' An empty selection or a cancelled panel ends the method before any drop runs.
            ' CheckAndNotifyCanExecute is called again inside SelectTables.
            If tables Is Nothing OrElse Not CheckAndNotifyCanExecute() Then Exit Sub
            Dim selectedTables = Me.SelectTables(tables)
            If selectedTables.IsNullOrEmpty Then Exit Sub
            ExecuteInteractive(New DropMultipleTablesAction(selectedTables))
        End Sub

        Public Sub GenerateCreateTablesScript(availableTables As IEnumerable(Of TableInfo))
            ' Views are removed from the list before selection, so only tables reach the script
            ' generation.
            Dim selectedTables = SelectTables(availableTables.Where(Function(t) Not t.IsView))
            If selectedTables.IsNullOrEmpty Then Exit Sub
            ' Script generation runs through ExecuteLongFunction. The result is shown in a
            ' read-only dialog that still allows copying and saving to a file.
            Dim createTablesRenreVo = SydadexApplication.ExecuteLongFunction(Function() selectedTables.CreateTablesRenreVo)
            Paneles.PanelRenreVo.ShowDialog(createTablesRenreVo, New PanelRenreVoOptions With {.IsReadOnly = True, .AllowCopy = True, .AllowSaveFile = True})
        End Sub

        ''' <summary>
        ''' Returns Nothing when the input is Nothing or the execution check fails. Otherwise it
        ''' returns whatever the selection panel yields.
        ''' </summary>
        Public Function SelectTables(availableTables As IEnumerable(Of TableInfo)) As IEnumerable(Of TableInfo)
            If availableTables Is Nothing OrElse Not CheckAndNotifyCanExecute() Then Return Nothing
            ' The item template is read from a DorsaVel theme resource dictionary, using the
            ' TableInfo type as the key.
            Dim template = New ResourceDictionary With {.Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/TableInfoItemTemplate.xaml", UriKind.Absolute)}.Item(GetType(TableInfo))
            Dim panelOptions = New PanelSeleccionObjetoOptions(Of TableInfo)(availableTables) With {
               .Title = SelectTheTablesToDelete,
               .ItemTemplate = template,
               .ShowAllItem = True
           }
            Dim selection = Paneles.PanelSeleccionObjeto.SelectMultipleResultOrDefaultSelected(panelOptions)
            Return selection
        End Function

        ''' <summary>
        ''' Elimina el conjunto de procedimientos seleccionados de la base de datos del servidor
        ''' </summary>
        Public Sub DropRoutines()
            If Not CheckAndNotifyCanExecute() Then Exit Sub

            Dim availableRoutines = Me.TryGetAllRoutinesInfo()
            ' Nothing means the routine list could not be read, and the message has already been
            ' shown.
            If availableRoutines Is Nothing Then Exit Sub

            Dim template = New ResourceDictionary With {.Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/RoutineInfoItemTemplate.xaml", UriKind.Absolute)}.Item(GetType(RoutineInfo))
            Dim panelOptions = New PanelSeleccionObjetoOptions(Of RoutineInfo)(availableRoutines) With {
                .Title = SelectTheProceduresToDelete,
                .ItemTemplate = template,
                .ShowAllItem = True
            }
            ' An empty selection stops here, so DropMultipleRoutinesAction never runs with no
            ' routines.
            Dim selectedRoutines = Paneles.PanelSeleccionObjeto.SelectMultipleResultOrDefaultSelected(panelOptions)
            If selectedRoutines.IsNullOrEmpty Then Exit Sub
            ExecuteInteractive(New DropMultipleRoutinesAction(selectedRoutines))
        End Sub

        ''' <summary>
        ''' Elimina el conjunto de claves seleccionadas para una tabla indicada en la base de datos del servidor
        ''' </summary>
        ''' <param name="instruccion">Instrucción con la tabla objetivo con las claves a borrar</param>
        Public Sub DropTableIndexes(instruccion As TableStatementInfo)
            If Not CheckAndNotifyCanExecute Then Return
            Dim indexes As IEnumerable(Of IndexInfo) = Nothing
            Try
                Dim table = instruccion.NameToIdentifier
                ' If reading the table or its indexes throws, the message is shown and indexes
                ' stays Nothing. The overload then exits on that Nothing.
                indexes = CurrentDataSource().GetTableInfo(table, Nothing).GetIndexes()
            Catch ex As Exception
                UserInteraction.Box(String.Format(ItWasNotPossibleToObtainTheKeyListOfTableParameter, instruccion.NameInvariant), ex)
            End Try
            ' Delegates to the handler returned by the statement's own project, not necessarily
            ' this instance.
            instruccion.Project.ExecutionHandler().DropTableIndexes(instruccion.MainIdentifier, indexes)
        End Sub

        ''' <summary>
        ''' With selectAll set, every index starts selected. The drop runs only when the panel is
        ''' accepted and the result is not empty.
        ''' </summary>
        Public Sub DropTableIndexes(table As IIdentifier, availableIndexes As IEnumerable(Of IndexInfo), Optional selectAll As Boolean = False)
            If availableIndexes Is Nothing OrElse Not CheckAndNotifyCanExecute() Then Exit Sub
            Dim panelOptions = New PanelSeleccionObjetoOptions(Of IndexInfo)(availableIndexes) With {
                .Title = SelectTheIndexesToDelete,
                .StartSize = New Size(450, 350),
                .DisplayTextPath = NameOf(IndexInfo.Name),
                .ImagePath = "/Resources/img/16x16/key_db_blue.png",
                .ImageSelectors = {New KeyValuePair(Of String, String)(NameOf(IndexInfo.IsPrimary), "/Resources/img/16x16/icon_databasecolumnpk.png")},
                .ShowAllItem = True
            }
            If selectAll Then
                panelOptions.SelectedItems = availableIndexes
            End If
            Dim panelResult = Paneles.PanelSeleccionObjeto.SelectMultiple(panelOptions)
            ' Both a cancelled panel and an accepted empty selection end the method without
            ' running a drop.
            If Not panelResult.IsAccepted OrElse panelResult.Value.IsNullOrEmpty Then Exit Sub
            ExecuteInteractive(New DropTableIndexesAction(table, panelResult.Value))
        End Sub

        Public Sub DropTableColumns(table As TableStatementInfo)
            Dim availableColumns As IEnumerable(Of ColumnInfo) = TryGetColumnsInfo(table)
            If availableColumns Is Nothing Then Exit Sub
            Dim selection = PanelSeleccionObjeto.SelectMultipleResultOrDefaultSelected(Of ColumnInfo)(New PanelSeleccionObjetoOptions(Of ColumnInfo)(availableColumns) With {
                .Title = SelectTheColumnsToDelete,
                .ImagePath = "pack://application:,,,/DorsaVel;component/Resources/img/16x16/db_field.png",
                .DisplayTextPath = NameOf(ColumnInfo.ColumnName),
                .ShowAllItem = True})
            If selection.IsNullOrEmpty Then Exit Sub
            ExecuteInteractive(New DropTableColumnsAction(selection))
        End Sub

        ''' <summary>
        ''' Same flow as DropTableIndexes. A failed lookup leaves constraints as Nothing, and the
        ''' overload then returns at once.
        ''' </summary>
        Public Sub DropTableConstraints(instruccion As TableStatementInfo)
            If Not CheckAndNotifyCanExecute Then Return
            Dim constraints As IEnumerable(Of ConstraintInfo) = Nothing
            Try
                Dim table = instruccion.NameToIdentifier
                constraints = CurrentDataSource().GetTableInfo(table, Nothing).GetConstraints()
            Catch ex As Exception
                UserInteraction.Box(String.Format(ItWasNotPossibleToObtainTheKeyListOfTableParameter, instruccion.NameInvariant), ex)
            End Try
            DropTableConstraints(instruccion.MainIdentifier, constraints)
        End Sub

        ''' <summary>
        ''' Elimina el conjunto de claves seleccionadas para una tabla indicada en la base de datos del servidor
        ''' </summary>
        Public Sub DropTableConstraints(table As IIdentifier, availableConstraints As IEnumerable(Of ConstraintInfo), Optional selectAll As Boolean = False)
            If availableConstraints Is Nothing OrElse Not CheckAndNotifyCanExecute() Then Exit Sub

            ' Primary keys are filtered out and the result is materialized with ToList. The
            ' selection list, and the selectAll preselection, therefore never include a primary
            ' key.
            availableConstraints = availableConstraints.Where(Function(c) Not c.IsPrimaryKey).ToList

            Dim panelOptions = New PanelSeleccionObjetoOptions(Of ConstraintInfo)(availableConstraints) With {
                .Title = SelectTheKeysToDelete,
                .StartSize = New Size(450, 350),
                .DisplayTextPath = NameOf(ConstraintInfo.Name),
                .ImagePath = "/Resources/img/16x16/key_db_blue.png",
                .ImageSelectors = {New KeyValuePair(Of String, String)(NameOf(ConstraintInfo.IsPrimaryKey), "/Resources/img/16x16/icon_databasecolumnpk.png"),
                                   New KeyValuePair(Of String, String)(NameOf(ConstraintInfo.IsForeignKey), "/Resources/img/16x16/key_db.png")},
                .ShowAllItem = True
            }
            If selectAll Then
                panelOptions.SelectedItems = availableConstraints
            End If
            Dim panelResult = Paneles.PanelSeleccionObjeto.SelectMultiple(panelOptions)
            If Not panelResult.IsAccepted OrElse panelResult.Value.IsNullOrEmpty Then Exit Sub
            ' The accepted constraints go to the project's ExecuteInteractive rather than this
            ' handler's.
            Project.ExecuteInteractive(New DropTableConstraintsAction(table, panelResult.Value))
        End Sub

        ''' <summary>
        ''' Returns Nothing after showing a message if listing fails. Callers treat Nothing as
        ''' "stop".
        ''' </summary>
        Private Function TryGetAllRoutinesInfo() As IEnumerable(Of RoutineInfo)
            Try
                Return CurrentDataSource.GetRoutinesInfo(Nothing)
            Catch ex As Exception
                UserInteraction.Box(ItWasNotPossibleToObtainTheProcedureListFromDatabase, ex)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Does not call CheckAndNotifyCanExecute itself. DropTables runs the check before calling
        ''' it.
        ''' </summary>
        Public Function TryGetAllTablesInfo() As IEnumerable(Of TableInfo)
            Try
                Return CurrentDataSource.GetTablesInfo
            Catch ex As Exception
                UserInteraction.Box(ItWasNotPossibleToObtainTheTableListFromDatabase, ex)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing either when the check fails or after showing a message on a lookup
        ''' error.
        ''' </summary>
        Public Function TryGetTableInfo(t As TableOrViewStatementInfo) As TableInfo
            If Not CheckAndNotifyCanExecute() Then Return Nothing
            Try
                Return CurrentDataSource().GetTableInfo(t.MainIdentifier, Nothing)
            Catch ex As Exception
                UserInteraction.Box(String.Format(ItWasNotPossibleToObtainTheTableInformationOfParameter, t.MainIdentifier.FullName), ex)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Resolves the table through TryGetTableInfo, so the execution check and the error message
        ''' happen there.
        ''' </summary>
        Public Function TryGetColumnsInfo(t As TableOrViewStatementInfo) As IEnumerable(Of ColumnInfo)
            Dim tableInfo = TryGetTableInfo(t)
            Return tableInfo.TryGetColumns()
        End Function

        ''' <summary>
        ''' Reads the database info from whichever source CurrentDataSource selects.
        ''' </summary>
        Public Function GetDbInfo() As DbInfo
            Return CurrentDataSource.GetCurrentDbInfo()
        End Function

    End Class
End Namespace
