' Ribbon sub-item that lists the connections of the project's environment as view models and
' tracks which connection is selected. Setting Project rebuilds the whole collection, and changing
' SelectedConnection pushes the value into that collection and refreshes the matching view model.
' Two commands connect the menu to the code: one toggles the selected connection, the other opens
' the environment panel and then rebuilds the list. Connections stays Nothing until the first
' rebuild, so a selection made earlier is only carried over when Project is later set.
Imports System.Windows
Imports DevExpress.Xpf
Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl.View
    Partial Public Class RibbonButtonConnections
        Inherits Bars.BarSubItem

#Region "Dependency properties"
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'Project
        '-------------------------------------------------------------------------------------------------------------------------------------------
        Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project", GetType(Proyecto), GetType(RibbonButtonConnections), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf OnProjectPropertyChanged)))
        Public Property Project As Proyecto
            Get
                Return GetValue(ProjectProperty)
            End Get
            Set
                SetValue(ProjectProperty, Value)
            End Set
        End Property
        Private Shared Sub OnProjectPropertyChanged(rbc As RibbonButtonConnections, e As DependencyPropertyChangedEventArgs)
            ' Every change of Project, including to Nothing, rebuilds the connection list.
            rbc.RefreshConnections()
        End Sub
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'EnviromentPropertiesCommand 
        '-------------------------------------------------------------------------------------------------------------------------------------------
        Private _EnviromentPropertiesCommand As New Wpf.Comando(Sub() EnviromentProperties)
        Public ReadOnly Property EnviromentPropertiesCommand As Wpf.Comando
            Get
                Return _EnviromentPropertiesCommand
            End Get
        End Property
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'EnviromentProperties
        '-------------------------------------------------------------------------------------------------------------------------------------------
        Public Sub EnviromentProperties()
            ' The panel edits the same Environment instance that RefreshConnections reads
            ' afterwards.
            PanelEnvironment.Show(Project.Environment, Project)
            'Forzamos el refresh de los iconos y demás
            RefreshConnections()
        End Sub
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'SelectedConnection
        '-------------------------------------------------------------------------------------------------------------------------------------------
        Public Shared ReadOnly SelectedConnectionProperty As DependencyProperty = DependencyProperty.Register("SelectedConnection", GetType(IDataSource), GetType(RibbonButtonConnections), New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf OnSelectedConnectionPropertyChanged)))
        Public Property SelectedConnection As IDataSource
            Get
                Return GetValue(SelectedConnectionProperty)
            End Get
            Set
                SetValue(SelectedConnectionProperty, Value)
            End Set
        End Property
        Private Shared Sub OnSelectedConnectionPropertyChanged(rbc As RibbonButtonConnections, e As DependencyPropertyChangedEventArgs)
            ' Before the first rebuild there is no collection; the selection is kept in the
            ' property and copied in by RefreshConnections.
            If rbc.Connections IsNot Nothing Then
                rbc.Connections.CurrentConnection = e.NewValue
                rbc.RefreshSelectedViewModel()
            End If
        End Sub
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'SelectedConnectionVM, la Envoltura de datasource para el vaivén de mostrar en pantalla
        '-------------------------------------------------------------------------------------------------------------------------------------------
        Private Shared ReadOnly SelectedConnectionVMPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("SelectedConnectionVM", GetType(DataSourceViewModel), GetType(RibbonButtonConnections), New FrameworkPropertyMetadata())
        Public Shared ReadOnly SelectedConnectionVMProperty As DependencyProperty = SelectedConnectionVMPropertyKey.DependencyProperty
        Public ReadOnly Property SelectedConnectionVM As DataSourceViewModel
            Get
                Return GetValue(SelectedConnectionVMProperty)
            End Get
        End Property
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'Connections lista de proyecto y connection actual
        '-------------------------------------------------------------------------------------------------------------------------------------------
        Private Shared ReadOnly ConnectionsPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("Connections", GetType(DataSourcesViewModelCollection), GetType(RibbonButtonConnections), New FrameworkPropertyMetadata())
        Public Shared ReadOnly ConnectionsProperty As DependencyProperty = ConnectionsPropertyKey.DependencyProperty
        Public ReadOnly Property Connections As DataSourcesViewModelCollection
            Get
                Return GetValue(ConnectionsProperty)
            End Get
        End Property
        '-------------------------------------------------------------------------------------------------------------------------------------------
        'ChangeSelectedConnectionCommand
        '-------------------------------------------------------------------------------------------------------------------------------------------
        Private _ChangeSelectedConnectionCommand As New Wpf.Comando(Sub(ds) ChangeSelectedConnection(ds))
        Public ReadOnly Property ChangeSelectedConnectionCommand As Wpf.Comando
            Get
                Return _ChangeSelectedConnectionCommand
            End Get
        End Property
        Friend Sub ChangeSelectedConnection(ds As DataSourceViewModel)
            ' Acts as a toggle: clicking the connection that is already selected clears the
            ' selection, and clicking any other selects it.
            If ds.DataSource Is SelectedConnection Then
                SelectedConnection = Nothing
            Else
                SelectedConnection = ds.DataSource
            End If
        End Sub
        Private Sub RefreshConnections()
            ' A new collection is built each time instead of updating the old one, so bindings get
            ' a fresh instance; with no Project it stays empty.
            Dim newConnections As New DataSourcesViewModelCollection
            If Project IsNot Nothing Then
                Dim aux As IEnumerable(Of IDataSource) = Project.Environment?.Connections
                newConnections.DefaultConnectionName = Project.Environment.DefaultConnectionName
                newConnections.CurrentConnection = SelectedConnection
                ' Each view model gets the new collection, so it can read the default and current
                ' connection names; a Nothing connection list adds nothing.
                newConnections.AddRange(aux?.Select(Function(ds) New DataSourceViewModel(ds, newConnections)).EmptyIfNull)
            End If
            ' Connections must be replaced before the view model is resolved, because
            ' RefreshSelectedViewModel reads it.
            SetValue(ConnectionsPropertyKey, newConnections)
            RefreshSelectedViewModel()
        End Sub
        Private Sub RefreshSelectedViewModel()
            ' The result follows whatever GetConnectionViewModel returns for SelectedConnection,
            ' including when no connection is selected.
            SetValue(SelectedConnectionVMPropertyKey, Connections.GetConnectionViewModel(SelectedConnection))
        End Sub
#End Region

    End Class
End Namespace
