' Edits an Endpoint in a dialog panel that holds its name, path and data, a tree of data directory
' nodes and a list of variables. The variables are edited apart from the endpoint, through
' EditVariablesCommand and PanelApiVariableManager, and are written back to the endpoint only in
' GuardarCambios. Business items sent to the panel through RecibirObjeto are dropped on the
' directory node that SelectedApiDataDirectoryNode picks. Show builds the panel and displays it.
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Controls
Imports DralaZa
Imports Sydadex.Service.Google
Imports Sydadex.Sql
Imports DorsaVel.Controls
Imports DorsaVel.Reports

Namespace RestApi

    Public Class PanelApiEndpoint
        Implements IBusinessItemReceiver

        <ModelProperty> Public Property Name As String
        <ModelProperty> Public Property Path As String
        <ModelProperty> Public Property Data As ApiData

        Public Property Variables As IEnumerable(Of SqlVariable)

        Public ReadOnly Property VariablesText As String
            Get
                ' EmptyIfNull makes a missing list give an empty string. For example, variables a
                ' and b give their names joined by JoinComma.
                Return Variables.EmptyIfNull.Select(Function(v) v.Name).JoinComma
            End Get
        End Property

        Public ReadOnly Property SelectedApiDataDirectoryNode As NodeApiDataDirectory
            Get
                ' With nothing selected, this returns the first NodeApiDataDirectory among the
                ' tree's items, and falls back to the tree's NodoPadre. A selected directory node
                ' is returned as it is. Any other selected node gives its NodoPadre. The result
                ' can be Nothing.
                Dim nodoData As Nodo = TreeViewData.SelectedItem
                If nodoData Is Nothing Then
                    Return {TreeViewData.Items.FirstOrDefaultOfType(Of NodeApiDataDirectory),
                            TreeViewData.NodoPadre}.FirstNotNull
                ElseIf TypeOf nodoData Is NodeApiDataDirectory Then
                    Return nodoData
                Else
                    Return nodoData.NodoPadre
                End If
            End Get
        End Property

        Public ReadOnly Property Catalog As ICommonCatalog

        ''' <summary>
        ''' Kept so that GuardarCambios can write the edited variables back to this endpoint.
        ''' </summary>
        Private ReadOnly ApiEndpoint As Endpoint

        Private Sub New(api As Endpoint, cat As ICommonCatalog)
            MyBase.New("Endpoint")
            InitializeComponent()
            ApiEndpoint = api
            _Catalog = cat
            ' The working list comes from SydadexClone of the endpoint's variables, and is empty
            ' when those are Nothing.
            Variables = api.Variables.EmptyIfNull.SydadexClone
            StartSize = New Size(700, 600)
            EstablecerViewModel(api, False)
        End Sub

        Public Property EditVariablesCommand As New Comando(AddressOf EditVariables)

        Private Sub EditVariables()
            ' The list is replaced by whatever the manager returns.
            Variables = PanelApiVariableManager.Show(Variables, Catalog)
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            ' The edited list goes through NullIfEmpty before it is assigned, and then the base
            ' save runs.
            ApiEndpoint.Variables = Variables.NullIfEmpty
            Return MyBase.GuardarCambios
        End Function

        Public Shared Function Show(apiEndpoint As Endpoint, cat As ICommonCatalog) As Boolean
            Return VentanaBase.MostrarVentana(New PanelApiEndpoint(apiEndpoint, cat))
        End Function

        Public Sub RecibirObjeto(o As ICommonBusinessItem) Implements IBusinessItemReceiver.RecibirObjeto
            ' Items are ignored until the tree has a NodoPadre, and also when no directory node
            ' can be resolved.
            If TreeViewData?.NodoPadre IsNot Nothing Then
                Dim node = SelectedApiDataDirectoryNode
                If node IsNot Nothing Then
                    node.DropItem(o)
                End If
            End If
        End Sub

    End Class

End Namespace
