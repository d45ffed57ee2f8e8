' Hosts one dashboard document in the main window. It builds an AppViewModel from a file name or
' an existing Dashboard and uses it as the data context for the window and for its New and Open
' panels. Document queries, the closing check and the catalog-view interface calls are passed on
' to the view model, its dashboard or WindowContent. Catalog-access failures and report password
' requests arrive as events, are handled synchronously on the UI thread, and have their outcome
' written back into the event arguments. Closing needs a saved layout and the dashboard's consent,
' unless the application is read-only.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Windows
Imports System.Windows.Controls
Imports BellaLin.View
Imports ValmeZo
Imports ValmeZo.Language
Imports DralaZa
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Reports

Namespace BellaLin.View
Class MainWindow
    Inherits Wpf.MainWindowBase
    Implements IControlWithCatalogView


    Private t As AmazonKey

    Public Shared ReadOnly ComandoDeshabilitado As Comando = Comando.ComandoDeshabilitado

    ''' <summary>
    ''' True only when a view model exists and it holds a loaded dashboard.
    ''' </summary>
    Public Overrides ReadOnly Property IsAnyDocumentOpened As Boolean
        Get
            Return AppViewModel?.Dashboard IsNot Nothing
        End Get
    End Property

    Public Event CerrarArchivo As EventHandler

    Public Function GetDocumentInfo() As DocumentInfo
        Return AppViewModel?.GetDocumentInfo
    End Function

    ''' <summary>
    ''' Returns Nothing when there is no view model or no dashboard, instead of throwing.
    ''' </summary>
    Friend Function OpenedPath() As ReportDefinition
        Return AppViewModel?.Dashboard?.ReportDefinition
    End Function

    ''' <summary>
    ''' The view model must exist before Initialize runs, because Initialize binds it as the data
    ''' context; the same holds for the Dashboard overload.
    ''' </summary>
    Public Sub New(filename As String)

        ' En este punto tienes que hacer una llamada a Me.InitializeComponent   
        AppViewModel = New AppViewModel(Me, filename)
        Me.Initialize()
    End Sub
    Public Sub New(dashboard As Dashboard)

        ' En este punto tienes que hacer una llamada a Me.InitializeComponent   
        AppViewModel = New AppViewModel(Me, dashboard)
        Me.Initialize()
    End Sub

    ''' <summary>
    ''' DataContext is set before InitializeComponent so XAML bindings resolve against the view
    ''' model as soon as they are created.
    ''' </summary>
    Private Sub Initialize()
        DataContext = AppViewModel
        InitializeComponent()
        InitializeWithDataContext()
    End Sub

    Private Sub InitializeWithDataContext()
        ' These subscriptions to Dashboard and ReportDefinition events are skipped while testing,
        ' so their handlers, which open dialogs, never run then.
        If Not CurrentDomain.IsTesting Then
            AddHandler Dashboard.ImposibleAccederCatalogo, AddressOf OnDashboardCatalogInaccessible
            AddHandler ReportDefinition.AskReportPasswordEvent, AddressOf OnReportDefinitionAskPaswword
        End If
        PanelNuevo.EstablecerDataContext(AppViewModel)
        PanelAbrir.EstablecerDataContext(AppViewModel)
    End Sub

    Private Sub OnLoaded() Handles Me.Loaded
        Activate()
        SessionInformation.Add(ValmeZo.Language.Literals.WpfApplicationLoaded)
    End Sub

    ''' <summary>
    ''' The initial load exception is shown only after the content has rendered, so the message
    ''' appears over a visible window.
    ''' </summary>
    Protected Overrides Sub OnContentRendered(e As EventArgs)
        MyBase.OnContentRendered(e)
        AppViewModel.ShowInitialLoadExceptionIfExists()
    End Sub

    Private ReadOnly AppViewModel As AppViewModel

    Private Sub RaiseCerrarArchivo() Handles PanelNuevo.CerrarArchivo, PanelAbrir.CerrarArchivo
        RaiseEvent CerrarArchivo(Me, EventArgs.Empty)
    End Sub

    Friend Sub ComprobacionesPreviasGuardado()
        If WindowContent IsNot Nothing Then WindowContent.SaveLayout()
    End Sub

    Friend Function PermisoParaCerrar() As Boolean
        ' In read-only mode the window closes without saving the layout or asking the dashboard.
        If GlobalViewModel.Singleton.ReadOnlyMode Then Return True
        ComprobacionesPreviasGuardado()
        Dim lDash = AppViewModel?.Dashboard
        ' With no dashboard loaded, closing is always permitted.
        Return lDash Is Nothing OrElse lDash.PermisoParaCerrar
    End Function

    Private Sub OnDashboardCatalogInaccessible(e As DashboardCatalogErrorEventArgs)
        ' Invoke runs synchronously on the UI thread, so the flags written to e are set before the
        ' code that raised the event continues.
        Dispatcher.Invoke(Sub()
                              Dim dashboard As Dashboard = e.Dashboard
                              Dim ex = e.Exception
                              ' Only the application's main window shows prompts; other windows
                              ' just mark the event handled.
                              If SydadexApplication.Current.MainWindow Is Me Then
                                  Dim lComandoVolver = New Comando(ValmeZo.Language.Literals.ChangeCatalog, Sub() ExtensionesDeReport.ChangeCatalog(dashboard), Nothing) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/recycle.png")}
                                  If ex.IsSydadexAuthenticatedNeededException Then
                                      Dim lToken = WebToken.Current
                                      Dim isAnswered = False
                                      ' Sign-in and the question repeat while the token is still
                                      ' the same object and the answer was neither Cancel nor
                                      ' None; any other answer asks again.
                                      Do While lToken Is WebToken.Current AndAlso Not isAnswered
                                          GlobalApplicationViewModel.SignIn()
                                          isAnswered = DorsaVelMessajeBox.Show(New Message(ValmeZo.Language.Literals.YouMustSignInToAccessTheCatalog, MessageType.Question) With {.Excepcion = ex, .EsCancelable = True}, {lComandoVolver.ToDorsaVelMessageBoxComandInfo(True)}).IsIn(MessageBoxResult.Cancel, MessageBoxResult.None)
                                      Loop
                                      ' Credentials count as changed only if sign-in replaced the
                                      ' current token reference.
                                      e.HasChangedCredentials = lToken IsNot WebToken.Current
                                  ElseIf TypeOf ex Is ReadingCatalogException AndAlso ex.Cast(Of ReadingCatalogException)().SignInWithSydadexIfNeeded().SyncResult() Then
                                      e.HasChangedCredentials = True
                                  Else
                                      DorsaVelMessajeBox.Show(New Message(AddCrLf(ex.Message.AddFinalPointIfMissing), MessageType.Error) With {.Excepcion = ex}, {lComandoVolver.ToDorsaVelMessageBoxComandInfo(True)})
                                  End If
                              End If
                              ' Set on every path, including when this window is not the main
                              ' window.
                              e.Handled = True
                          End Sub)
    End Sub

    Private Sub OnReportDefinitionAskPaswword(def As ReportDefinition, e As AskPasswordEventArgs)
        ' Accepting supplies the typed password; any other outcome sets Cancel on the request.
        Dispatcher.Invoke(Sub()
                              Dim Resultado = Wpf.Paneles.PanelPasswordField.Show(New Wpf.Paneles.PanelPasswordFieldOptions With {
                                                                               .WindowTitle = ValmeZo.Language.Literals.DocumentPassword,
                                                                               .Information = ValmeZo.Language.Literals.ThisDocumentIsProtectedWithPassword})
                              If Resultado.IsAccepted Then
                                  e.Password = Resultado.Value
                              Else
                                  e.Cancel = True
                              End If
                          End Sub)
    End Sub

    Private Sub Window_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Cancelling keeps the window open whenever PermisoParaCerrar refuses.
        If Not PermisoParaCerrar() Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Both interface members forward to WindowContent.
    ''' </summary>
    Public Function TreeViewCatalog() As TreeView Implements IControlWithCatalogView.TreeViewCatalog
        Return WindowContent.TreeViewCatalog()
    End Function

    Public Sub OnLocalizeBussinesItem() Implements IControlWithCatalogView.OnLocalizeBussinesItem
        WindowContent.OnLocalizeBussinesItem
    End Sub


    'The drag and drop is handled by the viewmodel 
    ' The protected method seems to be necessary for calling from the XAML code
    Protected Sub OnRibbonFiltersDrop(sender As Object, e As System.Windows.DragEventArgs)
        AppViewModel.OnRibbonFiltersDrop(e)
    End Sub
End Class
End Namespace
