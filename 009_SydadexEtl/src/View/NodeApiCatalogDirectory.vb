' Shows a folder of API catalog entries as a tree node. The base list node builds the folder's
' children from the directory's Items, and this class adds rename and delete commands on top of
' the base commands. A rename asks for a validated folder name, writes it to the directory and
' then refreshes the node text.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Public Class NodeApiCatalogDirectory
    Inherits NodeApiCatalogList
    Implements INodeReorganizable(Of IApiCatalogDefinitionBase)

    Public ReadOnly Property Item As IApiCatalogDefinitionBase Implements INodeReorganizable(Of IApiCatalogDefinitionBase).Item

    Public Sub New(dir As ApiCatalogDirectory, p As Proyecto)
        ' The base constructor receives the directory's own Items collection, so child entries are
        ' read from and written to that folder.
        MyBase.New(dir.Items, p)
        Item = dir
        RefreshName()
        ' Concat appends to the commands the base constructor already set, so the inherited list
        ' commands come first.
        Me.Comandos = Me.Comandos.Concat({Me.ChangeNameCommand, Me.DeleteCommand})
        AutoExpandir = True
    End Sub

    Private ReadOnly _ChangeNameCommand As New Comando(Literals.ChangeName, Sub() ChangeName()) With {.Icono = Recursos.BitmapImage("Resources/img/16x16/pencil.png")}
    Public ReadOnly Property ChangeNameCommand As Comando
        Get
            Return _ChangeNameCommand
        End Get
    End Property

    Private ReadOnly _DeleteCommand As New Comando(Literals.Delete, Sub() Delete()) With {.Icono = Recursos.BitmapImage("Resources/img/16x16/delete2.png")}
    Public ReadOnly Property DeleteCommand As Comando
        Get
            Return _DeleteCommand
        End Get
    End Property

    Private Sub RefreshName()
        Texto = Item.Name
    End Sub

    Private Sub ChangeName()
        ' The prompt is pre-filled with the current name, and ValidateFolderName is passed as the
        ' validation callback.
        Dim newName = PanelCampoTexto.AskText(New PanelTextFieldOptions With {.Description = Literals.FolderName, .DefaultValue = Item.Name, .ValidateFunction = AddressOf ValidateFolderName})
        If newName.IsAccepted Then
            ' Item is typed as the interface, so it is cast to the concrete directory to set Name.
            Item.Cast(Of ApiCatalogDirectory).Name = newName.Value
            RefreshName()
        End If
    End Sub

    Private Sub Delete()
        ' Confirming removes the folder node, and the question warns that all of its contents go
        ' with it.
        If UserInteraction.Question(String.Format(Literals.AskWantToDeleteTheFolderParameterBetweenQuotesAndAllItsContents, Item.Name)) Then Me.RemoveFromParent()
    End Sub

End Class
End Namespace
