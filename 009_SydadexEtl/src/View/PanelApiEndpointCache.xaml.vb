' A modal dialog for editing an endpoint's cache settings: its path, its Cacheable flag, and a
' parameters query that must provide every route parameter. The query text is kept apart in
' ParametersQueryString. It is edited through PanelEditorRenreVo and previewed through
' PanelValores, each with an engine context created from the project. GuardarCambios validates on
' a clone of the endpoint, so a rejected save leaves the real endpoint untouched. It copies only
' ParametersQuery back, and only when Cacheable is set.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class PanelApiEndpointCache
    <ModelProperty>
    Public Property Path As String
    <ModelProperty>
    Public Property Cacheable As Boolean
    Public Property ParametersQueryString As String
    Private ReadOnly Endpoint As Common.Endpoint
    Private ReadOnly Project As Proyecto

    Private Sub New(endpointVM As EndPointViewModel, project As Proyecto)
        MyBase.New(Literals.Cache)
        InitializeComponent()
        Me.Endpoint = endpointVM.Endpoint
        Me.Project = project
        ' An endpoint without a query yields Nothing here rather than failing.
        ParametersQueryString = endpointVM.Endpoint.ParametersQuery?.RenreVo
        MyBase.StartSize = New Size(600, MinHeight)
        MyBase.IsHeightSizable = False
        MyBase.AcceptIconVisible = False
        MyBase.EstablecerViewModel(endpointVM,False)
    End Sub

    Public ReadOnly Property EditQueryCommand As New Comando(Sub() EditQuery())

    Public ReadOnly Property ViewResultCommand As New Comando(Sub() ViewResult())

    Private Sub EditQuery()
        Dim qs = ParametersQueryString
        Dim result = Paneles.PanelEditorRenreVo.Show(New Paneles.PanelEditorRenreVoOptions With {
            .RenreVo = qs,
            .ValidateCodeType = RenreVoValidationType.ColumnsAndParameters
        },Project.CreateEngineContext())

        ' A cancelled edit keeps the previous query text.
        If result.IsAccepted Then
            Me.ParametersQueryString = result.Value
        End If
    End Sub

    Private Sub ViewResult()
        Paneles.PanelValores.ShowDialog(New Paneles.PanelValuesOptions With {
            .RenreVo = ParametersQueryString,
            .EngineContext = Project.CreateEngineContext
        })
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        Try
            ' The checks run on a clone so that a failed check leaves no partial change on the
            ' real endpoint.
            Dim tmp = Endpoint.SydadexClone
            tmp.Path = Path
            tmp.Cacheable = Cacheable

            ' The parameter keys are read from the clone after the new Path is assigned.
            Dim paramsInRoute = tmp.Parameters.Select(Function(p) p.Key).ToList
            Dim query = ParametersQueryString?.TrimAllWhitespace
            ' A whitespace-only query trims to empty and passes. A non-empty query on an endpoint
            ' with no parameters is rejected.
            If paramsInRoute.Count = 0 AndAlso Not query.IsNullOrEmpty Then
                Box(Literals.YouShouldNotSpecifyAParametersQueryIfTheRequestPathDoesNotContainAnyParameter)
                Return False
            End If


            tmp.ParametersQuery = query.NullIfEmpty?.ToQueryStatement
            ' EmptyIfNull gives an empty column list when there is no query, so any route
            ' parameter then fails the loop below.
            Dim columnsOnQuery = (tmp.ParametersQuery?.Columns.Select(Function(col) col.Alias)).EmptyIfNull.ToList

            ' Each route key must match a column alias exactly. For example, route key "id"
            ' against alias "Id" is rejected.
            For Each par In paramsInRoute
                If Not columnsOnQuery.Contains(par) Then
                    Box(String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, par))
                    Return False
                End If
            Next

            ' Any exception raised while listing the cacheable endpoints with the project context
            ' lands in the Catch and blocks the save.
            Dim cachableEndpoints = tmp.CacheableEndpoints(Project.CreateEngineContext).ToList

            If Cacheable Then
                Endpoint.ParametersQuery = tmp.ParametersQuery
            Else
                ' Turning caching off drops the stored query even if query text was entered.
                Endpoint.ParametersQuery = Nothing
            End If

        Catch ex As Exception
            Box(ex)
            Return False
        End Try
        Return MyBase.GuardarCambios()
    End Function

    Public Overloads Shared Function ShowDialog(endpointVM As EndPointViewModel, project As Proyecto)
        Return New PanelApiEndpointCache(endpointVM,project).ShowDialog
    End Function
End Class
End Namespace
