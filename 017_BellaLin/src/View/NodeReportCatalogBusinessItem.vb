' A catalog tree node for a BusinessItemView, built on the base business-item view node. For
' non-folder items, the constructor adds a new-calculated-item command and a copy-name command to
' the inherited commands. Child nodes are built with the same parent catalog, receiver and
' folder-drag flag. A new calculated item is created from the wrapped object, edited by the user
' and passed to the parent catalog's CreateNewItem.
Imports ValmeZo.ExtensionesDeBusinessItem
Imports ValmeZo.ExtensionesDeEnumerable
Namespace BellaLin.View
''' <summary>
''' Representa un nodo que corresponde a un Business Item que está en un informe.
''' </summary>
Public Class NodeReportCatalogBusinessItem
    Inherits Wpf.NodeBusinessItemView


    Dim NodesReportCatalog As NodesReportCatalog

    ReadOnly Property Dashboard As Common.Dashboard
        Get
            Return NodesReportCatalog.Dashboard
        End Get
    End Property
    Sub New(parentNodeReport As NodesReportCatalog, item As Common.BusinessItemView,
            receptor As Wpf.Reports.IBusinessItemReceiver, allowDragFolders As Boolean)
        MyBase.New(item, receptor, allowDragFolders)
        If Not Objeto.EsCarpeta Then
            ' If the inherited commands are {A, OpenDocumentation, B}, the index is 1 and the
            ' result is {A, NewCalculatedItem, OpenDocumentation, B, CopyName}. If there is no
            ' documentation command, NewCalculatedItem goes at the end, just before CopyName.
            Dim indexNewComando = Comandos.Count
            If Comandos.Contains(OpenDocumentationCommand) Then
                indexNewComando = Comandos.IndexOf(OpenDocumentationCommand)
            ElseIf Comandos.Contains(OpenCatalogDocumentationCommand) Then
                indexNewComando = Comandos.IndexOf(OpenCatalogDocumentationCommand)
            End If
            Dim newComandos = Comandos.ToList
            newComandos.Insert(indexNewComando, NewCalculatedItemCommand)
            newComandos.Add(CopyNameCommand)
            Me.Comandos = newComandos
        End If
        ' Dashboard reads through this field, so it is only usable once the constructor has
        ' finished.
        Me.NodesReportCatalog = parentNodeReport
        Me.ConstructorNodos = Function(o) New NodeReportCatalogBusinessItem(parentNodeReport, CType(o, Common.BusinessItemView), receptor, allowDragFolders)
    End Sub
    ''' <summary>
    ''' The new item starts from the wrapped object; it goes to the catalog only if the editor
    ''' returns True.
    ''' </summary>
    Private Sub NewCalculatedItem()
        Dim item = New Common.UserBusinessItem(Objeto)
        If PanelUserBusinessItemProperties.EditUserBusinessItem(item, Dashboard) Then
            NodesReportCatalog.CreateNewItem(item)
        End If
    End Sub
    ''' <summary>
    ''' Texto is read when the command runs, so the node's current text is copied.
    ''' </summary>
    Private ReadOnly CopyNameCommand As New Wpf.Comando(Common.Language.Literals.CopyName,
    Sub() Wpf.SystemClipboard.Copy(Texto))

    Private ReadOnly NewCalculatedItemCommand As New Wpf.Comando(Common.Language.Literals.NewCalculatedItem,
         AddressOf NewCalculatedItem)

End Class
End Namespace
