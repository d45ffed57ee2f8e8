' Groups an API service's endpoints by category under one node. A category has no object of its
' own: it exists only as the Category string on endpoints, so the children are the endpoints whose
' Category equals this node's text. Adding or inserting an endpoint stamps that text onto it so it
' lands in this group. Renaming rewrites the Category of every matching endpoint.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class NodeApiCategory
    Inherits NodoCarpeta
    Implements INodeContainer(Of Endpoint)

    Private ReadOnly ApiService As ApiService

    Public Sub New(name As String, apiService As ApiService)
        Me.Texto = name
        Me.ApiService = apiService
        Me.AutoExpandir = True
        Me.Comandos = {NewEndpointCommand}
        ' Children are filtered live on Category = Texto. An endpoint with a different category,
        ' or a service with no endpoint list, yields no children here.
        Me.ObtenedorHijos = Function() apiService.Endpoints.EmptyIfNull.Where(Function(ep) ep.Category = Me.Texto)
        Me.ConstructorNodos = Function(ep) New NodeEndpoint(ep, apiService)
    End Sub

    Public Sub AddItemInModel(item As Endpoint) Implements INodeContainer(Of Endpoint).AddItemInModel
        ' Category is set before the endpoint enters the service list so that the endpoint matches
        ' this node's child filter.
        item.Category = Me.Texto
        ApiService.Endpoints.Add(item)
    End Sub

    Public Sub InsertItemInModel(item As Endpoint, indexItem As Endpoint) Implements INodeContainer(Of Endpoint).InsertItemInModel
        item.Category = Me.Texto
        ApiService.Endpoints.InsertAt(item, indexItem)
    End Sub

    Public Sub RemoveItemFromModel(item As Endpoint) Implements INodeContainer(Of Endpoint).RemoveItemFromModel
        ApiService.Endpoints.Remove(item)
    End Sub

    Private ReadOnly _NewEndpointCommand As New Comando(Literals.NewEndpoint, Sub() NewEndpoint())
    Public ReadOnly Property NewEndpointCommand As Comando
        Get
            Return _NewEndpointCommand
        End Get
    End Property

    Private Sub NewEndpoint()
        Dim createdEndpoint As New Endpoint With {.ApiService = ApiService}
        Me.AddNewChild(createdEndpoint)
        ' The new node is found by reference identity (Is), so the selection lands on the endpoint
        ' that was just created.
        Me.SelectNode(Of NodeEndpoint)(Function(node) node.Item Is createdEndpoint)
    End Sub

    Public Sub SetCategoryName(value As String)
        ' The filter compares against the old Texto, so Texto must change only after the loop. For
        ' example, with text "Users" and endpoints A(Users) and B(Orders),
        ' SetCategoryName("People") moves only A, and then the node text becomes "People".
        For Each endpointToRename In ApiService.Endpoints.Where(Function(ep) ep.Category = Me.Texto)
            endpointToRename.Category = value
        Next
        Me.Texto = value
    End Sub

End Class
End Namespace
