' A WPF templated control that edits an ApiService, showing its endpoints in a tree taken from the
' control template and exposing the selected node's view model for the template to bind. Setting
' ApiService makes sure the endpoint list exists, drops cached view models, recomputes the
' read-only flags and rebuilds the tree root; the tree then raises NodoPadreChanged, which selects
' a NodeEndpoint and so runs OnSelectedNodeChanged. Each selection change validates the outgoing
' endpoint view model, saves the undo and redo stacks of the visible code editors under it, and
' restores those saved for the incoming one. Commands open dialogs for service properties, code
' editing, endpoint caching and result preview; accepted dialogs raise ApiServiceEdited. Dispose
' empties the caches and detaches the tree handlers.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Alternet.Editor.Wpf
Imports ValmeZo
Imports ValmeZo.Model
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' Lookless control whose visuals come from the template set in the shared constructor; it also
    ''' implements IUIDisposable so its caches and tree handlers can be released.
    ''' </summary>
    Public Class ApiServiceEditor
        Inherits Control
        Implements IUIDisposable

        ''' <summary>
        ''' Only this property has a change callback, so replacing the service is what resets the
        ''' endpoint cache, the flags and the tree.
        ''' </summary>
        Public Shared ReadOnly ApiServiceProperty As DependencyProperty = DependencyProperty.Register("ApiService",
                                                                                                            GetType(ApiService),
                                                                                                            GetType(ApiServiceEditor),
                                                                                                            New FrameworkPropertyMetadata(AddressOf OnApiServicePropertyChanged))
        Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project",
                                                                                                            GetType(Proyecto),
                                                                                                            GetType(ApiServiceEditor),
                                                                                                            New FrameworkPropertyMetadata())
        Public Shared ReadOnly FileProperty As DependencyProperty = DependencyProperty.Register("File",
                                                                                                            GetType(FileInfo),
                                                                                                            GetType(ApiServiceEditor),
                                                                                                            New FrameworkPropertyMetadata())
        ''' <summary>
        ''' Defaults to ApiServiceEditorViewMode.Path; changes are forwarded to the root tree node
        ''' rather than stored anywhere else.
        ''' </summary>
        Public Shared ReadOnly ViewModeProperty As DependencyProperty = DependencyProperty.Register("ViewMode",
                                                                                                    GetType(ApiServiceEditorViewMode),
                                                                                                    GetType(ApiServiceEditor),
                                                                                                    New FrameworkPropertyMetadata(ApiServiceEditorViewMode.Path, AddressOf OnViewModePropertyChanged))

        ''' <summary>
        ''' The read-only properties below are registered with keys, so only this class can write
        ''' them, through SetValue with the key; bindings can only read them.
        ''' </summary>
        Private Shared ReadOnly SelectedViewModelPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("SelectedViewModel",
                                                                                                            GetType(NotifyPropertyChanged),
                                                                                                            GetType(ApiServiceEditor),
                                                                                                            New FrameworkPropertyMetadata(Nothing))
        Public Shared ReadOnly SelectedViewModelProperty As DependencyProperty = SelectedViewModelPropertyKey.DependencyProperty

        Private Shared ReadOnly HasAuthenticationPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("HasAuthentication",
                                                                                                            GetType(Boolean),
                                                                                                            GetType(ApiServiceEditor),
                                                                                                            New FrameworkPropertyMetadata(False))
        Public Shared ReadOnly HasAuthenticationProperty As DependencyProperty = HasAuthenticationPropertyKey.DependencyProperty

        Private Shared ReadOnly CacheablePropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("Cacheable",
                                                                                                            GetType(Boolean),
                                                                                                            GetType(ApiServiceEditor),
                                                                                                            New FrameworkPropertyMetadata(False))
        Public Shared ReadOnly CacheableProperty As DependencyProperty = CacheablePropertyKey.DependencyProperty

        Private Shared ReadOnly IsStaticApiPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("IsStaticApi",
                                                                                                           GetType(Boolean),
                                                                                                           GetType(ApiServiceEditor),
                                                                                                           New FrameworkPropertyMetadata(False))
        Public Shared ReadOnly IsStaticApiProperty As DependencyProperty = IsStaticApiPropertyKey.DependencyProperty

        ''' <summary>
        ''' Loads the resource dictionary from the TelviZo assembly and takes the entry keyed by
        ''' this control's type as the default Template, so every instance gets that template
        ''' without needing an explicit style.
        ''' </summary>
        Shared Sub New()
            Dim themeDictionary As New ResourceDictionary() With {
                .Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/ApiServiceEditorTemplate.xaml", UriKind.Absolute)
            }
            Control.TemplateProperty.OverrideMetadata(GetType(ApiServiceEditor),
                                        New FrameworkPropertyMetadata(themeDictionary(GetType(ApiServiceEditor))))
        End Sub

        Public Property ApiService As ApiService
            Get
                Return GetValue(ApiServiceProperty)
            End Get
            Set(value As ApiService)
                SetValue(ApiServiceProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Runs on every change of ApiService, including a change to Nothing.
        ''' </summary>
        Private Shared Sub OnApiServicePropertyChanged(ase As ApiServiceEditor,
                                                       e As DependencyPropertyChangedEventArgs)
            'Reset endpoints
            If e.NewValue IsNot Nothing AndAlso
               ase.ApiService.Endpoints Is Nothing Then

                ' A service without an endpoint list gets an empty one, so later loops such as
                ' ValidateAllAndShowResult can iterate it without a null check.
                ase.ApiService.Endpoints = New List(Of Endpoint)
            End If
            ' Cached view models are keyed by Endpoint instances of the previous service, so they
            ' no longer match any node and are dropped.
            ase.EndpointsViewModels.Clear()

            'Recalculate
            ase.RecalculateApiServiceProperties()

            ' Flags are recomputed first, then the tree is rebuilt; ResetRootNode does nothing if
            ' the template has not been applied yet, and OnApplyTemplate repeats it later.
            ase.ResetRootNode()
        End Sub

        Public Property Project As Proyecto
            Get
                Return GetValue(ProjectProperty)
            End Get
            Set(value As Proyecto)
                SetValue(ProjectProperty, value)
            End Set
        End Property

        Public Property File As FileInfo
            Get
                Return GetValue(FileProperty)
            End Get
            Set(value As FileInfo)
                SetValue(FileProperty, value)
            End Set
        End Property

        Public Property ViewMode As ApiServiceEditorViewMode
            Get
                Return GetValue(ViewModeProperty)
            End Get
            Set(value As ApiServiceEditorViewMode)
                SetValue(ViewModeProperty, value)
            End Set
        End Property

        Private Shared Sub OnViewModePropertyChanged(ase As ApiServiceEditor,
                                                     e As DependencyPropertyChangedEventArgs)
            ' Each null-conditional step makes this a no-op when the template is not applied yet
            ' or the tree has no root, for example with ApiService set to Nothing.
            ase._TreeViewEndpoints?.NodoPadre?.Cast(Of NodeApiService)?.UpdateViewModeCommand.Execute(e.NewValue)
        End Sub

        Public ReadOnly Property SelectedViewModel As NotifyPropertyChanged
            Get
                Return GetValue(SelectedViewModelProperty)
            End Get
        End Property

        Public ReadOnly Property HasAuthentication As Boolean
            Get
                Return GetValue(HasAuthenticationProperty)
            End Get
        End Property

        Public ReadOnly Property Cacheable As Boolean
            Get
                Return GetValue(CacheableProperty)
            End Get
        End Property

        Public ReadOnly Property IsStaticApi As Boolean
            Get
                Return GetValue(IsStaticApiProperty)
            End Get
        End Property

        ''' <summary>
        ''' Filled lazily in OnSelectedNodeChanged, so only endpoints that have been selected at
        ''' least once have an entry; ValidateAllAndShowResult relies on that and checks only those
        ''' endpoints.
        ''' </summary>
        Public ReadOnly Property EndpointsViewModels As Dictionary(Of Endpoint, EndPointViewModel) = New Dictionary(Of Endpoint, EndPointViewModel)()

        ''' <summary>
        ''' Outer key is the endpoint view model, inner key is an editor's Name, and the tuple holds
        ''' copies of that editor's undo list (Item1) and redo list (Item2).
        ''' </summary>
        Public ReadOnly Property EditorsUndoLists As New Dictionary(Of EndPointViewModel, Dictionary(Of String, Tuple(Of IEnumerable(Of IUndoData), IEnumerable(Of IUndoData))))()

        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()
            ' The tree is looked up by its part name and used straight away, so the template must
            ' provide PART_TreeView_Endpoints.
            _TreeViewEndpoints = FindTemplateElement(Of TreeViewExtendido)(Me, "PART_TreeView_Endpoints")
            AddHandler _TreeViewEndpoints.NodoPadreChanged, AddressOf OnRootNodeChanged
            AddHandler _TreeViewEndpoints.SelectedItemChanged, AddressOf OnSelectedNodeChanged
            ' Needed because ApiService may have been set before the template existed, when
            ' ResetRootNode had no tree to fill.
            ResetRootNode()
        End Sub

        Private _TreeViewEndpoints As TreeViewExtendido

        ''' <summary>
        ''' These commands are the ones the template binds to; the editor-related ones receive the
        ''' EditorRenreVoWithButton (or the EndPointViewModel for caching) as their command
        ''' parameter.
        ''' </summary>
        Public ReadOnly Property GenerateOpenApiComand As New Comando(
            AddressOf GenerateOpenApi)
        Public ReadOnly Property PropertiesComand As New Comando(
            Sub() Properties(PanelApiServicePropertiesViews.General))
        Public ReadOnly Property EditQueryCommand As New Comando(
            Sub(editor) Me.EditQuery(editor))
        Public ReadOnly Property EditCollectionCommand As New Comando(
            Sub(editor) Me.EditCollection(editor))
        Public ReadOnly Property EditStatementsCommand As New Comando(
            Sub(editor) Me.EditStatements(editor))
        Public ReadOnly Property ViewResultCommand As New Comando(
            Sub(editor) Me.ViewResult(editor))

        ''' <summary>
        ''' ApiServiceCacheCommand and AuthenticationCommand open the same properties dialog as
        ''' PropertiesComand, but on a different starting view.
        ''' </summary>
        Public ReadOnly Property ApiServiceCacheCommand As New Comando(
            Sub() Properties(PanelApiServicePropertiesViews.Cache))

        Public ReadOnly Property AuthenticationCommand As New Comando(
            Sub() Properties(PanelApiServicePropertiesViews.Authentication))

        Public ReadOnly Property ConfigureCacheCommand As New Comando(
            Sub(endpointVM) Me.ConfigureCache(endpointVM))

        Private Sub Properties(view As PanelApiServicePropertiesViews)
            ' The current endpoint is validated before the dialog opens, so its ValidationResult
            ' is current.
            ValidateCurrentViewModel()
            If PanelApiServiceProperties.ShowDialog(ApiService,
                                                    Project,
                                                    view,
                                                    File?.ToFileLocation) Then
                ' A True result means the dialog was accepted; the flags are then read again
                ' because the dialog may have changed authentication, cache or static settings.
                RecalculateApiServiceProperties()

                ' Only cached view models are adjusted; endpoints never selected get an
                ' EndPointViewModel later, when they are first selected.
                If ApiService.IsStaticApi Then
                    'No static parameter is accepted in static api services
                    EndpointsViewModels.IteratorValues(Of EndPointViewModel)().ForEach(Sub(vm) vm.EnsureNotStaticProperties())
                End If
                RaiseApiServiceEdited()
            End If
        End Sub

        Private Sub EditQuery(editor As EditorRenreVoWithButton)
            EditEditorValue(editor, RenreVoValidationType.Expression)
        End Sub

        Private Sub EditCollection(editor As EditorRenreVoWithButton)
            EditEditorValue(editor, RenreVoValidationType.Collection)
        End Sub

        Private Sub EditStatements(editor As EditorRenreVoWithButton)
            EditEditorValue(editor, RenreVoValidationType.Statements)
        End Sub

        ''' <summary>
        ''' Opens the code editor panel on the editor's current text with the given validation type
        ''' and an engine context from Project, so Project must be set.
        ''' </summary>
        Private Sub EditEditorValue(editor As EditorRenreVoWithButton,
                                    validationType As RenreVoValidationType)
            Dim renreVo As String = editor.Text
            Dim resultado = PanelEditorRenreVo.Show(New PanelEditorRenreVoOptions With {
                .RenreVo = renreVo,
                .ValidateCodeType = validationType},
                Project.CreateEngineContext)
            If resultado.IsAccepted Then
                ' SetCurrentValue changes the text without replacing any binding on TextProperty,
                ' so the accepted value still flows to the bound model.
                editor.SetCurrentValue(EditorRenreVoWithButton.TextProperty, resultado.Value)
                RaiseApiServiceEdited()
            End If
        End Sub

        Private Sub ConfigureCache(endpointVM As EndPointViewModel)
            ' The dialog edits endpointVM directly; on acceptance, passing Nothing as the property
            ' name follows the INotifyPropertyChanged convention for "all properties changed", so
            ' every binding on it refreshes.
            If PanelApiEndpointCache.ShowDialog(endpointVM, Project) Then
                endpointVM.RaisePropertyChanged(Nothing)
                RaiseApiServiceEdited()
            End If
        End Sub

        Private Sub ViewResult(editor As EditorRenreVoWithButton)
            ' The editor kind is told apart by reference to its button command: query editors show
            ' their values, while any other editor's text must parse to a JSON statement, whose
            ' result is shown as JSON text.
            If editor.ButtonCommand Is EditQueryCommand Then
                PanelValores.ShowDialog(New PanelValuesOptions With {
                    .RenreVo = editor.Text,
                    .EngineContext = Project.CreateEngineContext()
                })
            Else
                ' If the text is not a JSON statement, the SydadexException from
                ' GetJsonStatementOrException is not caught here.
                PanelJsonViewer.ShowDialog(GetJsonStatementOrException(editor.Text).ExecuteJson(Project.CreateEngineContext()).ToString, Nothing)
            End If

        End Sub

        ''' <summary>
        ''' Throws SydadexException when the text parses to a statement that is not an
        ''' IJsonStatement.
        ''' </summary>
        Public Shared Function GetJsonStatementOrException(text As String) As IJsonStatement
            ' The text is parsed with Nothing as the argument of ToStatement, and only the type of
            ' the result is checked before it is returned.
            Dim sentence As IStatement = text.ToStatement(Nothing)
            If Not TypeOf sentence Is IJsonStatement Then
                Throw New SydadexException(ValmeZo.Language.Literals.AJsonStatementWasExpected)
            End If
            Return sentence
        End Function

        Private Sub GenerateOpenApi()
            ' Nothing is generated if any selected endpoint has a validation failure; the user has
            ' already seen the message by then.
            If ValidateAllAndShowResult() Then
                Dim openApiJson = OpenApiGenerator.GenerateOpenApiJson(ApiService,
                                                                        Project.CreateEngineContext())

                ' The HTML template is read from the assembly that contains StartEtl, and the
                ' generated JSON replaces the placeholder comment; if the placeholder is absent,
                ' the page is written unchanged.
                Dim template = Recursos.ReadTextFile(Recursos.CreateResourceUri(
                                                    $"pack://application:,,,/{GetType(StartEtl).Assembly.AssemblyName()};component/Resources/swagger.html"))

                template = template.Replace("/*{REPLACE WITH OPENAPI}*/", openApiJson.ToString)

                ' The page goes to a new temporary .html file, which is then launched with Start.
                Dim openApifile = TempDirectory.GetTempFile(FileExtensions.html)
                openApifile.WriteText(template)

                openApifile.Start()
            End If
        End Sub

        Private Function Editors() As IEnumerable(Of EditorRenreVoWithButton)
            ' Only editors present in the visual tree are found, so the result depends on which
            ' endpoint the template currently shows.
            Return Me.VisualTreeDescendants(Of EditorRenreVoWithButton)()
        End Function

        Private Sub OnSelectedNodeChanged(sender As Object,
                                          e As RoutedPropertyChangedEventArgs(Of Object))
            ' The outgoing endpoint is validated before selection moves, so its ValidationResult
            ' reflects its last edit.
            ValidateCurrentViewModel()
            Dim nodo As Object = Me._TreeViewEndpoints.SelectedItem
            Dim vmSeleccionado As NotifyPropertyChanged = Nothing
            If TypeOf nodo Is NodeEndpoint Then
                With DirectCast(nodo, NodeEndpoint)
                    ' One view model per Endpoint is reused across selections; Node is reassigned
                    ' each time because ResetRootNode builds new node objects for the same
                    ' endpoints.
                    Dim vm = EndpointsViewModels.GetOrAdd(.Item,
                                                          Function() New EndPointViewModel(.Item, Me))
                    vm.Node = DirectCast(nodo, NodeEndpoint)
                    vmSeleccionado = vm
                End With
            ElseIf TypeOf nodo Is NodeApiCategory Then
                ' Category view models are created new on each selection and never cached, so they
                ' have no saved undo lists.
                vmSeleccionado = New NodeApiCategoryViewModel(DirectCast(nodo,
                                                                         NodeApiCategory))
            End If

            'Save editor undo lists
            If TypeOf Me.SelectedViewModel Is EndPointViewModel Then
                Dim undos As New Dictionary(Of String, Tuple(Of IEnumerable(Of IUndoData), IEnumerable(Of IUndoData)))
                For Each editor In Editors()
                    undos.Add(editor.Name,
                              New Tuple(Of IEnumerable(Of IUndoData),
                                        IEnumerable(Of IUndoData))(editor.UndoList().ToList,
                                                                    editor.RedoList.ToList))

                Next
                EditorsUndoLists.AddOrUpdate(Me.SelectedViewModel, undos)
            End If

            ' Selection changes here; nodes that are neither endpoints nor categories leave
            ' SelectedViewModel as Nothing.
            SetValue(SelectedViewModelPropertyKey, vmSeleccionado)

            'Recover undo lists and update editors
            If TypeOf Me.SelectedViewModel Is EndPointViewModel AndAlso
                EditorsUndoLists.ContainsKey(Me.SelectedViewModel) Then

                Dim undos = EditorsUndoLists(Me.SelectedViewModel)
                For Each editor In Editors()
                    If undos.ContainsKey(editor.Name) Then
                        Dim undoRenewedValues = undos(editor.Name)
                        editor.SetUndoList(undoRenewedValues.Item1)
                        editor.SetRedoList(undoRenewedValues.Item2)
                    End If

                Next
            End If

        End Sub

        Private Sub OnRootNodeChanged(sender As Object,
                                      e As EventArgs)
            ' Called whenever the root node changes and selects a NodeEndpoint that is not
            ' Nothing, which in turn fires OnSelectedNodeChanged.
            _TreeViewEndpoints.SelectNode(Of NodeEndpoint)(Function(n As NodeEndpoint) n IsNot Nothing)
        End Sub

        ''' <summary>
        ''' Validates only when an endpoint is selected; the result is stored on the view model's
        ''' ValidationResult rather than returned.
        ''' </summary>
        Friend Sub ValidateCurrentViewModel()
            If TypeOf Me.SelectedViewModel Is EndPointViewModel Then
                Me.SelectedViewModel.Cast(Of EndPointViewModel).Validate()
            End If
        End Sub

        ''' <summary>
        ''' A non-null ValidationResult counts as a failure. For example, with three endpoints where
        ''' only the second was ever selected and its last validation failed, the message names the
        ''' second endpoint's Path, the method returns False, and the other two are never checked.
        ''' </summary>
        Public Function ValidateAllAndShowResult() As Boolean
            ValidateCurrentViewModel()
            ' Assumes ApiService is set; its Endpoints list is never Nothing once the service went
            ' through OnApiServicePropertyChanged.
            For Each endPoint In ApiService.Endpoints
                If EndpointsViewModels.ContainsKey(endPoint) AndAlso
                    EndpointsViewModels(endPoint).ValidationResult IsNot Nothing Then

                    Dim result As ExecutionResult = EndpointsViewModels(endPoint).ValidationResult
                    Dim msg As New Text.StringBuilder()
                    msg.AppendLine(String.Format(ValmeZo.Language.Literals.ThereIsAProblemWithTheEndpointParameterBetweenQuotesColon, endPoint.Path))
                    msg.AppendLine(result.Message)
                    UserInteraction.Box(msg.ToString, result.Exception)
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Sets NodoPadre whenever the tree exists, and the tree's NodoPadreChanged handler then
        ''' reselects an endpoint.
        ''' </summary>
        Private Sub ResetRootNode()
            If _TreeViewEndpoints IsNot Nothing Then
                If ApiService IsNot Nothing Then
                    _TreeViewEndpoints.NodoPadre = New NodeApiService(ApiService)
                Else
                    _TreeViewEndpoints.NodoPadre = Nothing
                End If
            End If
        End Sub

        Private Sub RecalculateApiServiceProperties()
            'Has authentication
            SetValue(HasAuthenticationPropertyKey, ApiService?.AuthenticationConfiguration IsNot Nothing)
            SetValue(CacheablePropertyKey, If(ApiService?.Cacheable, False))
            SetValue(IsStaticApiPropertyKey, If(ApiService?.IsStaticApi, False))
        End Sub

        ''' <summary>
        ''' Returns the selection of the editor that has keyboard focus, its whole text when nothing
        ''' is selected, or Nothing when no editor has focus.
        ''' </summary>
        Public Function SelectedText() As String
            Dim selectedEditor = Me.Editors.FirstOrDefault(Function(editor) editor.IsKeyboardFocusWithin)
            If selectedEditor IsNot Nothing Then
                Dim editorSelectedText As String = selectedEditor.SelectedText()
                If editorSelectedText.IsNullOrEmpty Then
                    Return selectedEditor.Text
                Else
                    Return editorSelectedText
                End If
            Else
                Return Nothing
            End If
        End Function

        Public Event ApiServiceEdited As EventHandler
        ''' <summary>
        ''' Friend, so view models in the same assembly can report edits through the same event.
        ''' </summary>
        Friend Sub RaiseApiServiceEdited()
            RaiseEvent ApiServiceEdited(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Empties each inner undo dictionary and then the outer one, and detaches both tree
        ''' handlers so the tree no longer calls back into this control.
        ''' </summary>
        Public Sub Dispose() Implements IUIDisposable.Dispose
            'EndpointsViewModels
            EndpointsViewModels.Clear()

            'EditorsUndoLists
            EditorsUndoLists.ForEach(
                Sub(kv)
                    kv.Value.Clear()
                End Sub)
            EditorsUndoLists.Clear()

            If _TreeViewEndpoints IsNot Nothing Then
                RemoveHandler _TreeViewEndpoints.NodoPadreChanged, AddressOf OnRootNodeChanged
                RemoveHandler _TreeViewEndpoints.SelectedItemChanged, AddressOf OnSelectedNodeChanged
            End If
        End Sub

    End Class

End Namespace
