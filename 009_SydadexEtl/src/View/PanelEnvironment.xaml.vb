' Edits an ETL environment's name, connections, default connection, replacements, file stores and
' credentials, then saves the owning project. The constructor loads the environment's lists into
' panel-side collections; connections are wrapped in DataSourceViewModel instances that share the
' Connections collection. GuardarCambios checks the name and default connection, writes the lists
' back to the environment and calls the project's TrySave. ConnectionNames is a snapshot that is
' rebuilt when the Connections view is left.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Partial Public Class PanelEnvironment : Inherits PanelBase

    Public Property SelectedView As PanelEnvironmentViews
        Get
            Return Me._SelectedView
        End Get
        Set(value As PanelEnvironmentViews)
            ' The old value is tested before assignment, so names are refreshed when leaving the
            ' Connections view, picking up any connections added or renamed there.
            If Me._SelectedView = PanelEnvironmentViews.Connections Then RefreshConnectionNames()
            Me._SelectedView = value
        End Set
    End Property
    Private _SelectedView As PanelEnvironmentViews

    <ModelProperty> Public Property Name As String
        Get
            Return Me._Name
        End Get
        Set(value As String)
            Me._Name = value
        End Set
    End Property
    Private _Name As String

    ''' <summary>
    ''' The default is held by the Connections collection itself, not by this panel.
    ''' </summary>
    <ModelProperty> Public Property DefaultConnectionName As String
        Get
            Return Connections.DefaultConnectionName
        End Get
        Set(value As String)
            Connections.DefaultConnectionName = value
        End Set
    End Property

    Public ReadOnly Property ConnectionNames As IEnumerable(Of String)
    Private Sub RefreshConnectionNames()
        ' Prepend(Nothing) adds an empty first entry for having no default; connections "A" and
        ' "B" give {Nothing, "A", "B"}.
        Me._ConnectionNames = (From vm In Me.Connections Select vm.Name).Prepend(Nothing).ToList()
    End Sub

    Public Property Connections As DataSourcesViewModelCollection = New DataSourcesViewModelCollection

    <ModelProperty> Public Property Replacements As List(Of Replacement)
        Get
            Return Me._Replacements
        End Get
        Set(value As List(Of Replacement))
            Me._Replacements = value
        End Set
    End Property
    Private _Replacements As List(Of Replacement)

    Public Property FileStores As New ObservableCollection(Of FileStore)
    Public Property Credentials As New ObservableCollection(Of IVendorCredentials)

    Public ReadOnly Property Project As Proyecto

    Private ReadOnly Environment As EtlEnvironment
    Public Sub New(e As EtlEnvironment, project As Proyecto)
        MyBase.New(Literals.EnvironmentProperties)
        InitializeComponent()
        Me.Environment = e
        Me._Project = project
        ' Each view model receives the same Connections collection it is added to.
        Me.Connections.AddRange(e.Connections.EmptyIfNull.Select(Function(ds) New DataSourceViewModel(ds, Connections)))
        ' File stores and credentials pass through JsonClone before entering the panel's
        ' collections; the environment's lists are only reassigned in GuardarCambios.
        Me.FileStores.AddRange(e.FileStores.EmptyIfNull.JsonClone)
        Me.Credentials.AddRange(e.Credentials.EmptyIfNull.JsonClone)
        RefreshConnectionNames()
        Me.StartSize = New Size(550, 500)
        Me.EstablecerViewModel(e, False)
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' An empty name blocks saving.
        If String.IsNullOrEmpty(Me.Name) Then
            Box(Literals.ANameForThisEnvironmentMustBeEstablished)
            Return False
        End If
        ' A missing default only warns and saving continues, but a default naming no existing
        ' connection blocks it; with connections "A" and "B", default "C" returns False.
        If String.IsNullOrEmpty(Me.DefaultConnectionName) Then
            BoxWarning(Literals.NoDefaultConnectionHasBeenSelected)
        Else
            If Me.Connections.FirstOrDefault(Function(vm) vm.Name = DefaultConnectionName) Is Nothing Then
                Box(String.Format(Literals.TheParameterBetweenQuotesConnectionDoesNotExists, DefaultConnectionName))
                Return False
            End If
        End If
        ' Connections are written back as the DataSource of each view model, in collection order.
        Me.Environment.Connections = Me.Connections.Select(Function(vm) vm.DataSource).ToList()
        Me.Environment.FileStores = Me.FileStores.ToList()
        Me.Environment.Credentials = Me.Credentials.ToList()

        MyBase.GuardarCambios()
        ' Only a result with Style OK counts as success; any other result is shown and False is
        ' returned.
        Dim result = Me.Project.TrySave()
        If result.Style = MessageStyle.OK Then
            Return True
        Else
            Box(result)
            Return False
        End If
    End Function

    Public Shared Sub Show(environment As EtlEnvironment, project As Proyecto)
        VentanaBase.MostrarVentana(New PanelEnvironment(environment, project))
    End Sub

End Class
End Namespace
