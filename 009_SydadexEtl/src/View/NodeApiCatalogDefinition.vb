' Shows one API catalog definition as a tree node, with its name as the text and its location as
' the tooltip. Editing goes through a properties dialog, and the node text is re-read from the
' definition afterwards. Deleting asks the user first and then detaches the node from its parent.
' Double-click and the Properties menu entry share one command object.
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class NodeApiCatalogDefinition
    Inherits Nodo
    Implements INodeReorganizable(Of IApiCatalogDefinitionBase)

    Public ReadOnly Property Item As IApiCatalogDefinitionBase Implements INodeReorganizable(Of IApiCatalogDefinitionBase).Item

    ''' <summary>
    ''' Item is assigned before RefreshName because RefreshName reads Item.Name. The parameter takes
    ''' the concrete definition, while Item exposes only the interface used for reorganizing.
    ''' </summary>
    Public Sub New(cat As ApiCatalogDefinition)
        Item = cat
        RefreshName()
        Me.ToolTip = cat.Location
        Me.Icono = Recursos.BitmapImage("Resources/img/16x16/book_open.png")
        Me.AutoExpandir = True
        Me.Comandos = {Me.PropertiesCommand, Me.DeleteCommand}
        Me.ComandoDobleClick = Me.PropertiesCommand
    End Sub

    Private ReadOnly _PropertiesCommand As New Comando(Literals.Properties, Sub() Properties()) With {.Icono = Recursos.BitmapImage("Resources/img/16x16/pencil.png")}
    Public ReadOnly Property PropertiesCommand As Comando
        Get
            Return _PropertiesCommand
        End Get
    End Property

    Private ReadOnly _DeleteCommand As New Comando(Literals.Delete, Sub() Delete()) With {.Icono = Recursos.BitmapImage("Resources/img/16x16/delete2.png")}
    Public ReadOnly Property DeleteCommand As Comando
        Get
            Return _DeleteCommand
        End Get
    End Property

    Private Sub Properties()
        ' The text is re-read only when the dialog reports acceptance, so a cancelled edit leaves
        ' the node text unchanged.
        If PanelApiCatalogDefinition.ShowDialog(Item) Then RefreshName()
    End Sub

    Private Sub RefreshName()
        Texto = Item.Name
    End Sub

    Private Sub Delete()
        ' The node is removed only after the user confirms, and the question shows the
        ' definition's name.
        If UserInteraction.Question(ValmeZo.Language.Literals.AskDeleteParameterBetweenQuotes.ToFormatDotNet(Item.Name)) Then Me.RemoveFromParent()
    End Sub

End Class
End Namespace
