' Edits a data source that is referred to only by its name. The user picks that name through the
' named-data-sources manager panel, and CopiaDataSource wraps it in a new DatasourceNamed.
Imports System.Windows
Imports System.Windows.Controls
Imports Crono
Imports ValmeZo

Namespace Controls
    Partial Public Class NamedDatasourceControl : Inherits DataSourceBaseControl

        ''' <summary>
        ''' Registered without metadata, so the type list stays Nothing until a binding or caller
        ''' sets it.
        ''' </summary>
        Public Shared ReadOnly AvailableDatasourceTypesProperty As DependencyProperty =
           DependencyProperty.Register("AvailableDatasourceTypes",
                                       GetType(IEnumerable(Of Type)),
                                       GetType(NamedDatasourceControl))

        Public Property AvailableDatasourceTypes As IEnumerable(Of Type)
            Get
                Return GetValue(AvailableDatasourceTypesProperty)
            End Get
            Set(value As IEnumerable(Of Type))
                SetValue(AvailableDatasourceTypesProperty, value)
            End Set
        End Property

        <ModelProperty>
        Public Property DatasourceName As String

        Public Property DataSourceSeleccionado As Sql.IDataSource

        Private Sub SelectNamedDatasource()
            ' The current name is handed to the panel, and whatever the panel returns replaces it.
            DatasourceName = Paneles.PanelNamedDataSourcesManager.Select(DatasourceName)
        End Sub

        Friend Overrides Function CopiaDataSource() As Sql.IDataSource
            Return New DatasourceNamed With {
                    .DatasourceName = DatasourceName
                    }
        End Function

        Public Sub New()
            MyBase.New()
            ' Selection is refused while the control is read-only.
            SelectNamedDatasourceCommand = New Comando(Sub() SelectNamedDatasource(), Function() Not IsReadOnly)
            DataSource = New DatasourceNamed
            InitializeComponent()
        End Sub

        Public Property SelectNamedDatasourceCommand As Comando
    End Class
End Namespace
