' Builds the Database folder node, whose children are a node for the project's current connection,
' when there is one, followed by one node per configured data source. Three project events patch
' the existing children instead of rebuilding the whole folder. A connection change swaps only the
' current-connection node at index 0, a data source change replaces every other child, and a
' table-filter change refreshes each database node. Before data source nodes are removed or
' reloaded, their CancelateRefreshDataBase is cancelled.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class NodoCarpetaBasesDatos
    Inherits Nodo


#Region "Proyecto"

    Private ReadOnly Proyecto As Proyecto

    Sub New(p As Proyecto)
        Proyecto = p
        Dropable = False
        Icono = ImagenesArbol.IcoDatabase
        Texto = ValmeZo.Language.Literals.Database
        Comandos = {ActualizarCommand}
        ' Children come from GetChildren as ready-made nodes, so the constructor only casts them.
        ConstructorNodos = Function(node) DirectCast(node, Nodo)
        ObtenedorHijos = AddressOf GetChildren
        AutoExpandir = True
        AddHandler Proyecto.ConnectionChanged, AddressOf OnProjectConnectionChanged
        AddHandler Proyecto.TableFilterChanged, AddressOf OnProjetTableFilterChanged
        AddHandler Proyecto.DataSourcesChanged, AddressOf OnProjectDataSourcesChanged
    End Sub

    Public Overrides Sub Actualizar()
        ' Pending database refreshes on every data source node are cancelled before the base class
        ' reloads the children.
        For Each node In TreeView.SubNodos(Of NodeDataSource)
            node.CancelateRefreshDataBase.Cancel()
        Next
        MyBase.Actualizar()
    End Sub

    Private Function GetCurrentConnectionNewNode() As NodeDataSource
        ' The True argument marks this node as the current connection, which
        ' NodeIsCurrentConnection later relies on.
        Return If(Proyecto.CurrentConnection Is Nothing, Nothing, New NodeDataSource(Proyecto, Proyecto.CurrentConnection, Proyecto.CurrentConnection.Name, True))
    End Function

    Public Shared Function NodeIsCurrentConnection(node As Nodo) As Boolean
        If TypeOf node Is NodeDataSource Then
            Return node.Cast(Of NodeDataSource).IsCurrentConnection
        ElseIf TypeOf node Is NodoBaseDatos Then
            Return node.Cast(Of NodoBaseDatos).IsCurrentConnection
        Else
            Return False
        End If
    End Function

    Private Sub OnProjectConnectionChanged()
        ' The search covers both NodeDataSource and NodoBaseDatos, so the old current-connection
        ' node is found whichever type it is.
        Dim oldCurrentConnectionNode = TreeView.SubNodos(Of Nodo).FirstOrDefault(Function(node) NodeIsCurrentConnection(node))
        If oldCurrentConnectionNode IsNot Nothing Then
            If TypeOf oldCurrentConnectionNode Is NodeDataSource Then
                oldCurrentConnectionNode.Cast(Of NodeDataSource).CancelateRefreshDataBase.Cancel()
            End If
            oldCurrentConnectionNode.RemoveNode()
        End If
        Dim newCurrentConnectionNode = GetCurrentConnectionNewNode()
        If newCurrentConnectionNode IsNot Nothing Then
            ' Inserting at index 0 keeps the current connection first, the same order GetChildren
            ' produces.
            TreeView.Items.Insert(0, newCurrentConnectionNode)
        End If
    End Sub

    Private Sub OnProjetTableFilterChanged()
        For Each node In TreeView.SubNodos(Of NodoBaseDatos)
            node.Actualizar()
        Next
    End Sub

    Private Sub OnProjectDataSourcesChanged()
        ' Every child that is not the current connection counts as a data source node. The
        ' replacements are appended after it.
        Dim oldDatasourcesNodes = TreeView.SubNodos(Of Nodo).Where(Function(node) Not NodeIsCurrentConnection(node))
        For Each node In oldDatasourcesNodes
            If TypeOf node Is NodeDataSource Then
                node.Cast(Of NodeDataSource).CancelateRefreshDataBase.Cancel()
            End If
            node.RemoveNode()
        Next
        For Each node In GetDataSourcesChildren()
            TreeView.Items.Add(node)
        Next
    End Sub

#End Region


#Region "Children"

    Private Iterator Function GetChildren() As IEnumerable(Of NodeDataSource)
        Dim currentNode = GetCurrentConnectionNewNode()
        If currentNode IsNot Nothing Then Yield currentNode

        For Each node In GetDataSourcesChildren()
            Yield node
        Next
    End Function
    Private Iterator Function GetDataSourcesChildren() As IEnumerable(Of NodeDataSource)
        ' A null or empty DataSources collection yields no nodes.
        If Proyecto.DataSources.IsNullOrEmpty Then Exit Function
        For Each ds In Proyecto.DataSources
            ' The label falls back from Name to the connection string and then to the generic data
            ' sources text. False marks the node as not the current connection.
            Yield New NodeDataSource(Proyecto, ds, ds.Name.IfIsNull(ds.ConnectionString).IfIsNull(ValmeZo.Language.Literals.DataSources), False)
        Next
    End Function

#End Region

End Class
End Namespace
