' Shows one endpoint of an API service as a tree node. The text is either the endpoint's path or
' its method name, depending on a view mode that the service node pushes down. The icons show
' caching or the HTTP method, plus an error marker when an execution result has been attached
' through SetError. That same error state decides whether a "show error" command appears alongside
' Delete.
Imports System.Net.Http
Imports System.Windows.Media
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class NodeEndpoint
    Inherits Nodo
    Implements INodeReorganizable(Of Endpoint)

    Public ReadOnly Property Item As Endpoint Implements INodeReorganizable(Of Endpoint).Item

    ''' <summary>
    ''' Starts as Path, so a new node shows the endpoint path until UpdateViewMode changes it.
    ''' </summary>
    Private ViewMode As ApiServiceEditorViewMode = ApiServiceEditorViewMode.Path

    Public ReadOnly Property ApiService As ApiService

    Public Sub New(endpoint As Endpoint, apiService As ApiService)
        Item = endpoint
        ' RefreshText reads ViewMode, which already holds its initial value here.
        RefreshText()
        RefreshIcon()
        Me.ApiService = apiService
        AutoExpandir = True
        Me.Comandos = {DeleteCommand}
    End Sub

    ''' <summary>
    ''' Displays the stored execution result. SetError adds this command to the list only while an
    ''' error is held.
    ''' </summary>
    Private ReadOnly _ShowErrorCommand As New Comando(Literals.ShowError, Sub() UserInteraction.Box(Me._Error))
    Public ReadOnly Property ShowErrorCommand As Comando
        Get
            Return _ShowErrorCommand
        End Get
    End Property

    Private ReadOnly _DeleteCommand As New Comando(Literals.Delete, Sub() Delete()) With {.Icono = Recursos.BitmapImage("Resources/img/16x16/delete2.png")}
    Public ReadOnly Property DeleteCommand As Comando
        Get
            Return _DeleteCommand
        End Get
    End Property

    Public Sub RefreshIcon()
        Dim methodIcon As ImageSource = Nothing
        ' A cacheable endpoint always gets the disk icon, whatever its method. For methods other
        ' than GET, POST, PUT and DELETE, methodIcon stays Nothing and is still appended.
        If Item.Cacheable Then
            methodIcon = Recursos.BitmapImage("Resources/img/16x16/diskdrive.png")
        Else
            Select Case Item.Method
                Case HttpMethod.Get : methodIcon = Recursos.BitmapImage("Resources/img/16x16/bullet_square_blue.png")
                Case HttpMethod.Post : methodIcon = Recursos.BitmapImage("Resources/img/16x16/bullet_square_green.png")
                Case HttpMethod.Put : methodIcon = Recursos.BitmapImage("Resources/img/16x16/bullet_square_yellow.png")
                Case HttpMethod.Delete : methodIcon = Recursos.BitmapImage("Resources/img/16x16/bullet_square_red.png")
            End Select
        End If
        Dim icons As IEnumerable(Of ImageSource) = {}
        ' The error icon is placed before the method icon. For example, a non-cacheable POST
        ' endpoint with an error gets {error, green}.
        If _Error IsNot Nothing Then icons = icons.ConcatOne(Recursos.BitmapImage("Resources/img/16x16/error.png"))
        icons = icons.ConcatOne(methodIcon)
        Me.Icons = icons
    End Sub

    Public Sub RefreshText()
        If ViewMode = ApiServiceEditorViewMode.Path Then
            Me.Texto = Item.Path
        Else
            Me.Texto = Item.MethodName
        End If
        ' The tooltip uses the first of Summary and Description that is not null.
        Me.ToolTip = {Item.Summary, Item.Description}.FirstNotNull
    End Sub

    ''' <summary>
    ''' Nothing means no error. RefreshIcon, SetError and the show-error command read this field.
    ''' </summary>
    Private _Error As ExecutionResult

    Public Sub SetError(er As ExecutionResult)
        _Error = er
        ' The show-error command is removed before it might be re-added, so repeated calls never
        ' list it twice. Passing Nothing clears both the command and the error icon.
        Me.Comandos = Me.Comandos.EmptyIfNull.ExceptOne(ShowErrorCommand).ToList
        ' This must follow the assignment to _Error because RefreshIcon decides on the error icon
        ' from that field.
        RefreshIcon()
        If _Error IsNot Nothing Then Me.Comandos = Me.Comandos.ConcatOne(ShowErrorCommand).ToList
    End Sub

    Private Sub Delete()
        If UserInteraction.Question(ValmeZo.Language.Literals.AskDeleteParameterBetweenQuotes.ToFormatDotNet(Item.Path)) Then Me.RemoveFromParent()
    End Sub

    ''' <summary>
    ''' The text is redrawn straight away, and the icons are left as they are.
    ''' </summary>
    Public Sub UpdateViewMode(newViewMode As ApiServiceEditorViewMode)
        ViewMode = newViewMode
        Me.RefreshText()
    End Sub

End Class
End Namespace
