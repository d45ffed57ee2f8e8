' Acts as the root node of an API service. Its children are the distinct category names found on
' the service's endpoints, and each name becomes a category node. The node offers a command to add
' a category, plus a parameterized command that switches every endpoint node beneath it between
' path and method-name display.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Public Class NodeApiService
    Inherits NodoCarpeta

    Public Sub New(apiService As ApiService)
        Me.MostrarComoPadre = False
        ' Categories come only from existing endpoints, sorted and then deduplicated. For example,
        ' endpoint categories Orders, Users and Orders give the children Orders and Users.
        Me.ObtenedorHijos = Function() apiService.Endpoints.EmptyIfNull.OrderBy(Function(ep) ep.Category).Select(Function(ep) ep.Category).Distinct
        Me.ConstructorNodos = Function(catName) New NodeApiCategory(catName, apiService)
        Comandos = {NewCategoryCommand}
    End Sub

    ''' <summary>
    ''' The command's argument is the view mode, which is pushed to each endpoint node found among
    ''' the sub-nodes so that each one redraws its text.
    ''' </summary>
    Private ReadOnly _UpdateViewModeCommand As New Comando(Sub(mode As ApiServiceEditorViewMode) Me.TodosLosSubNodos(Of NodeEndpoint)(False).ForEach(Sub(node) node.UpdateViewMode(mode)))
    Public ReadOnly Property UpdateViewModeCommand As Comando
        Get
            Return _UpdateViewModeCommand
        End Get
    End Property

    Private ReadOnly _NewCategoryCommand As New Comando(Literals.NewCategory, Sub() NewCategory)
    Public ReadOnly Property NewCategoryCommand As Comando
        Get
            Return _NewCategoryCommand
        End Get
    End Property

    Private Sub NewCategory()
        Dim catName = PanelCampoTexto.AskText(New PanelTextFieldOptions With {.Description = Literals.Category})
        ' A cancelled prompt or an empty name adds nothing.
        If catName.IsAccepted AndAlso Not catName.Value.IsNullOrEmpty Then Me.AddItem(catName.Value)
    End Sub

End Class
End Namespace
