' Shows a dialog panel where the user picks a data source type and configures it, optionally as a
' named connection. ShowDialog builds the panel from a PanelDataSourceOptions and hands back the
' hosted control's DataSource when the window is accepted. The constructor chooses a default
' source, binds the panel and passes that source and the credentials to the type-specific control
' hosted in DataSourceControlContainer. On accept, GuardarCambios checks the name for named
' sources and then saves the control's view model. Select and CrearNuevoNamedDataSource are
' shortcuts built on ShowDialog.
Imports System.ComponentModel
Imports System.Windows
Imports Crono
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.Controls

Namespace Paneles

    Public Class PanelDataSourceOptions

        Public Property DefaultValue As IDataSource
        Public Property IsNamedDataSource As Boolean
        Public Property IsSpecificNamedDataSource As Boolean
        Public Property ShowAdditionalFunctions As Boolean
        ''' <summary>
        ''' The default is computed per options instance, so every data source type is offered
        ''' unless the caller narrows the list.
        ''' </summary>
        Public Property AvailableDataSourceTypes As IEnumerable(Of Type) = PanelDataSource.AllDataSourceTypes()
        Public Property Credentials As ObjectModel.ObservableCollection(Of IVendorCredentials)

    End Class

    Partial Public Class PanelDataSource
        Inherits PanelBase
        Public Property EsNamedDataSource As Boolean
        Public Property TipoConexionSeleccionado As Type
        Public Property AvailableDatasourceTypes As IEnumerable(Of Type)
        Public Property DataSourceName As String
        Public Property ShowAdditionalFunctions As Boolean
        Public Property EsNamedDataSourceEspecifico As Boolean

        Public ReadOnly Property ShowNameField As Boolean
            Get
                ' Hidden for DatasourceNamed, matching GuardarCambios, which does not demand a
                ' name for that type.
                Return EsNamedDataSource AndAlso TipoConexionSeleccionado IsNot GetType(ValmeZo.DatasourceNamed)
            End Get
        End Property

        Public ReadOnly Property DataSourceControl As DataSourceBaseControl
            Get
                ' Nothing when the container is empty or holds another kind of content, so
                ' DataSource below is Nothing as well.
                Return TryCast(DataSourceControlContainer.Content, DataSourceBaseControl)
            End Get
        End Property

        Public ReadOnly Property DataSource As IDataSource
            Get
                Return DataSourceControl?.DataSource
            End Get
        End Property

        Private Sub New(options As PanelDataSourceOptions)
            MyBase.New(Literals.ConfigureConnection, "connection-properties")
            ShowAdditionalFunctions = options.ShowAdditionalFunctions
            AvailableDatasourceTypes = options.AvailableDataSourceTypes
            EsNamedDataSource = options.IsNamedDataSource
            EsNamedDataSourceEspecifico = options.IsSpecificNamedDataSource
            Dim defSource = options.DefaultValue
            ' SqlServer is appended after the available types, so it is used only when the list is
            ' Nothing or empty; otherwise the first listed type is instantiated.
            If defSource Is Nothing Then defSource = DirectCast(AvailableDatasourceTypes.EmptyIfNull.ConcatOne(GetType(ValmeZo.DatasourceSqlServer)).FirstOrDefault()?.Create(Nothing), IDataSource)
            DataSourceName = defSource.Name
            TipoConexionSeleccionado = defSource.GetType()
            ' Assigned before InitializeComponent so the XAML bindings resolve against it from the
            ' start.
            Me.DataContext = New Clon(Me)
            InitializeComponent()
            If TipoConexionSeleccionado IsNot Nothing Then
                ' Must run after InitializeComponent, because DataSourceControl reads the
                ' container that the XAML creates.
                DataSourceControl.DataSource = defSource
                DataSourceControl.Credentials = options.Credentials
            End If
            Dim paneles = Application.Current?.Windows.ToList(Of Window)()
            ' This panel is not yet in a window here, so only other open PanelDataSource windows
            ' count. When one exists, the smaller 520x395 size is used instead of 600x500.
            Dim HayDatasourcePanel = paneles?.Any(Function(w) TypeOf (w) Is VentanaBase AndAlso TypeOf w.Cast(Of VentanaBase)().Panel Is PanelDataSource)
            If HayDatasourcePanel Then
                StartSize = New Size(520, 395)
            Else
                StartSize = New Size(600, 500)
            End If
            IsHeightSizable = False
            IsWidthSizable = False
            AcceptIconVisible = False
        End Sub

        Public Shared Function AllDataSourceTypes() As IEnumerable(Of Type)
            Dim fuentes = GetType(IDataSource).CreatorClasses()
            ' Ordering descending on a Boolean puts True first, so types whose name contains "Sql"
            ' lead while the rest keep their relative order.
            Return fuentes.OrderByDescending(Function(c) c.Name.Contains("Sql")).ToList()
        End Function

        Public ReadOnly Property ShowTablesCommand As New Comando(Sub() ShowTables())

        Public Property TestConnectionCommand As New Comando(Sub() TestConnection())

        Public Sub TestConnection()
            DataSourceControl.TestConnection()
        End Sub

        Private Sub ShowTables()
            ' Reads database info from the object returned by CopiaDataSource and shows it as a
            ' node tree titled with the node's text.
            Dim info = DataSourceControl.CopiaDataSource().GetCurrentDbInfo()
            Dim nodoDb = New NodeDatabase(info)
            PanelMostrarNodos.Mostrar(nodoDb.Texto, nodoDb)
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            If EsNamedDataSource Then
                ' An empty name is rejected only for non-DatasourceNamed sources; returning False
                ' keeps the panel open.
                If String.IsNullOrEmpty(DataSourceName) AndAlso Not TypeOf (DataSource) Is ValmeZo.DatasourceNamed Then
                    UserInteraction.Box(Literals.YouMustSpecifyConnectionName)
                    Return False
                End If
                ' The name is written into the source before SaveModel, so the saved model
                ' includes it.
                DataSource.Name = DataSourceName
            End If
            ' The control's DataContext must implement IViewModel, otherwise DirectCast throws.
            DirectCast(DataSourceControl.DataContext, IViewModel).SaveModel()
            Return True
        End Function

        Public Shared Sub CrearNuevoNamedDataSource(nombre As String)
            ' Starts from a SqlServer source already named nombre and excludes DatasourceNamed
            ' from the choices. Only an accepted result is added to the common connections.
            Dim r = ShowDialog(New PanelDataSourceOptions() With {.DefaultValue = New ValmeZo.DatasourceSqlServer() With {.Name = nombre}, .IsNamedDataSource = True, .IsSpecificNamedDataSource = True, .AvailableDataSourceTypes = AllDataSourceTypes().ExceptOne(GetType(ValmeZo.DatasourceNamed))})
            If r.IsAccepted Then Config.Common.AddConnection(r.Value)
        End Sub

        Public Shared Function ShowDialog(options As PanelDataSourceOptions) As PanelResult(Of IDataSource)
            Dim panel = New PanelDataSource(options)
            If VentanaBase.MostrarVentana(panel) Then
                Return New PanelResult(Of IDataSource)(panel.DataSource, True)
            Else
                Return PanelResult(Of IDataSource).Cancelled()
            End If
        End Function

        Public Shared Function [Select](options As PanelDataSourceOptions) As IDataSource
            Dim r = ShowDialog(options)
            ' When the dialog is cancelled, the caller gets back options.DefaultValue, which may
            ' be Nothing.
            If r.IsAccepted Then Return r.Value Else Return options.DefaultValue
        End Function

        Private Sub RibbonPageGroup_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
            Dim bpg = DirectCast(sender, DevExpress.Xpf.Ribbon.RibbonPageGroup)
            ' The group shows at most one item: it is cleared and then refilled from the new
            ' DataContext, which must be an IBarItem.
            bpg.Items.Clear()
            If bpg.DataContext IsNot Nothing Then bpg.Items.Add(DirectCast(bpg.DataContext, DevExpress.Xpf.Bars.IBarItem))
        End Sub

    End Class


End Namespace
