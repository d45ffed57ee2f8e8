' Provides the dialog for a dashboard's document properties, which covers catalog, connection,
' query limits, encryption password, parameters, font and custom actions. The constructor puts
' parameters, custom actions and font into working copies and binds a ViewModelClon over the
' dashboard and this panel as the DataContext. GuardarCambios refuses to save without a catalog
' definition, writes those working copies back to the dashboard, and then calls the base save. The
' private constructor makes Show the entry point, and the Loaded handler switches to the requested
' start view.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports ValmeZo
Imports ValmeZo.Language
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles
Imports DorsaVel.Reports

Namespace BellaLin.View
Public Class PanelDashboardProperties
    Inherits PanelBase

    Public Property SelectedView As PanelDashboardPropertiesViews

    <ModelProperty>
    Public Property CatalogDefinition As CatalogDefinition

    <ModelProperty>
    Public Property Catalogo As ICommonCatalog

    <ModelProperty>
    Public Property DefaultChartPalete As ChartPalette

    <ModelProperty>
    Public Property AllowDataInput As Boolean

    <ModelProperty>
    Public Property IsReadOnly As Boolean

    <ModelProperty>
    Public Property CatalogGuid As String

    <ModelProperty>
    Public Property ConnectionMode As ConnectionMode

    <ModelProperty>
    Public Property CustomConnection As IDataSource

    <ModelProperty>
    Public Property ExecuteQueriesAutomatically As Boolean

    <ModelProperty>
    Public Property Timeout As Int32

    <ModelProperty>
    Public Property MaxRows As Integer?

    <ModelProperty>
    Public Property AllowGrainExpansion As Boolean

    <ModelProperty>
    Public Property ShowFiltersAsButtons As Boolean

    <ModelProperty>
    Public Property EncryptionPassword As String

    Public ReadOnly Property IsEncrypted As Boolean
        Get
            ' Any password that is not Nothing counts as encrypted. CheckBoxPassword_Click sets or
            ' clears it and then raises the change for this derived property.
            Return Me.EncryptionPassword IsNot Nothing
        End Get
    End Property

    Public Property Reports As IEnumerable(Of Report)

    Public Property Parameters As ObservableCollection(Of Parameter)

    Public Property FontProperties As FontProperties

    Public Property CustomActions As ObservableCollection(Of CustomDashboardAction)

    ''' <summary>
    ''' Holds the requested view until PanelBase_Loaded applies it.
    ''' </summary>
    Private _StartView As PanelDashboardPropertiesViews

    Public ReadOnly Property Dashboard As Dashboard

    Public ReadOnly Property IsServerCatalog As Boolean
        Get
            ' Gives False when no catalog is set, because ?. yields Nothing, and also when the
            ' catalog has no ServerEndpoints.
            Return Me.Catalogo?.ServerEndpoints IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property CatalogDisplayString() As String
        Get
            ' A catalog "Sales" with localizator "X" gives "Sales (X)". When both are missing, the
            ' result is " ()".
            Return String.Format("{0} ({1})", Me.Catalogo?.Name, Me.CatalogDefinition?.Localizator)
        End Get
    End Property

    Public ReadOnly Property WindowContent As WindowContent

    Private Sub New(i As Dashboard, wc As WindowContent, initialView As PanelDashboardPropertiesViews)
        MyBase.new(DocumentProperties, "document-properties")
        _WindowContent = wc
        _Dashboard = i
        _StartView = initialView
        InitializeComponent()
        ' Copies the list, so adding or removing parameters leaves the dashboard untouched until
        ' GuardarCambios. The Parameter objects themselves are shared.
        Me.Parameters = New ObservableCollection(Of Parameter)(_Dashboard.Parameters)
        ' EmptyIfNull lets a dashboard without actions start with an empty collection.
        ' GuardarCambios reverses this with NullIfEmpty.
        Me.CustomActions = New ObservableCollection(Of CustomDashboardAction)(_Dashboard.CustomActions.EmptyIfNull().SydadexClone())
        ' A missing font gets a fresh object so the bindings have a target. GuardarCambios turns
        ' an empty one back into Nothing.
        If i.FontProperties Is Nothing Then
            Me.FontProperties = New FontProperties
        Else
            Me.FontProperties = i.FontProperties.SydadexClone()
        End If
        Me.IsHeightSizable = False
        Me.AcceptIconVisible = False

        ViewModelClon = New ViewModelClon(Of Object)(i, Me)
        MyBase.DataContext = Me.ViewModelClon
    End Sub

    Private Sub PanelBase_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Changes the view and notifies the clone only when the start view differs, so the
        ' bindings refresh to the new view.
        If _StartView <> Me.SelectedView Then
            Me.SelectedView = _StartView
            Me.ViewModelClon.NotifySomePropertiesMightHaveChanged()
        End If
    End Sub

    Public ReadOnly Property NewReportCommand As New Comando(AddressOf NewReport)
    Public ReadOnly Property AsistenteCatalogoCommand As New Comando(AddressOf AsistenteCatalogo)

    Private Sub AsistenteCatalogo()
        ' The wizard starts from the current definition and GUID, and its selection is applied
        ' only if the user accepts it.
        Dim p As New PanelSeleccionCatalogo(Me.CatalogDefinition, Me.CatalogGuid)
        If VentanaBase.MostrarVentana(p) Then
            Me.CatalogDefinition = p.CatalogDefinitionSeleccionado
            Me.Catalogo = p.Catalog
        End If
    End Sub

    ''' <summary>
    ''' The node arrives as the command parameter, and the work is delegated to that node's own
    ''' command.
    ''' </summary>
    Private Sub NewReport(node As NodeDashboardReports)
        node.NewReportCommand.Execute()
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' Without a catalog definition, a message is shown and nothing is written back to the
        ' dashboard.
        If CatalogDefinition Is Nothing Then
            UserInteraction.Box(Literals.TheCatalogPathCannotBeLeftBlank)
            Return False
        Else
            _Dashboard.Parameters = Me.Parameters

            If Me.FontProperties.IsEmpty Then
                _Dashboard.FontProperties = Nothing
            Else
                _Dashboard.FontProperties = Me.FontProperties
            End If

            _Dashboard.CustomActions = Me.CustomActions.NullIfEmpty()
            Return MyBase.GuardarCambios()
        End If
    End Function

    ''' <summary>
    ''' With no password set, the user is asked for one, which is stored only if accepted. With a
    ''' password set, the user must confirm before it is removed.
    ''' </summary>
    Private Sub CheckBoxPassword_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        If Me.EncryptionPassword Is Nothing Then
            Dim r As PanelResult(Of String) = PanelSetPassword.Show()
            If r.IsAccepted Then
                Me.EncryptionPassword = r.Value
            End If
        ElseIf UserInteraction.Question(AskEnsureWantUnprotectTheDocument) Then
            Me.EncryptionPassword = Nothing
        End If

        ' Raised on every click because IsEncrypted has no setter that could notify by itself.
        Me.ViewModelClon.NotifyPropertyChanged(NameOf(IsEncrypted))
    End Sub

    Public Shared Function Show(i As Dashboard, wc As WindowContent, initialView As PanelDashboardPropertiesViews) As Boolean
        Return VentanaBase.MostrarVentana(New PanelDashboardProperties(i, wc, initialView))
    End Function

End Class
End Namespace
