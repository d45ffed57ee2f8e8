' Editable list of chat assistants. Each is drawn with a robot icon and its name, uses its
' description as tooltip, and is disabled when the assistant is not enabled. Creating and editing
' go through the assistant dialog with the current Project, and a duplicate command copies an item
' under a new name. File and Project are bindable inputs, and ActualRelativeFile combines them for
' bindings.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Controls
Imports SqlClass = DorsaVel.Paneles.PanelSql
Namespace Sydadex.Etl.View
Public Class ListViewApiAssistants
    Inherits ListViewBase(Of IChatAssistant)

    Public Shared ReadOnly FileProperty As DependencyProperty = DependencyProperty.Register(NameOf(File), GetType(FileLocation), GetType(ListViewApiAssistants), New FrameworkPropertyMetadata)
    Public Property File As FileLocation
        Get
            Return GetValue(FileProperty)
        End Get
        Set(ByVal value As FileLocation)
            SetValue(FileProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register(NameOf(Project), GetType(Proyecto), GetType(ListViewApiAssistants), New FrameworkPropertyMetadata)
    Public Property Project As Proyecto
        Get
            Return GetValue(ProjectProperty)
        End Get
        Set(ByVal value As Proyecto)
            SetValue(ProjectProperty, value)
        End Set
    End Property

    Public ReadOnly Property ActualRelativeFile As FileLocation
        Get
            Return File.IfIsNull(Project?.ActualLocation)
        End Get
    End Property

    ''' <summary>
    ''' Auto-implemented and never assigned in this class, so it stays Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Caption As String
    Shared Sub New()
        OverrideTemplate(GetType(ListViewApiAssistants))
        Dim p16 = New FrameworkElementFactory(GetType(ImagenConTexto))
        p16.SetValue(ImagenConTexto.ImageSourceProperty, Recursos.BitmapImage("Resources/img/16x16/robot.png"))
        p16.SetValue(ImagenConTexto.ImageSizeProperty, 16.0)
        p16.SetValue(ImagenConTexto.TextProperty, New Binding(NameOf(ValmeZo.IChatAssistant.Name)))
        p16.SetValue(ToolTipProperty, New Binding(NameOf(ValmeZo.IChatAssistant.Description)))
        p16.SetValue(IsEnabledProperty, New Binding(NameOf(ValmeZo.IChatAssistant.IsEnabled)))
        Dim dt16 As New DataTemplate With {.VisualTree = p16}
        ' Overriding the metadata default makes this template the item template of every instance
        ' of the type, without setting it per control.
        ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewApiAssistants), New FrameworkPropertyMetadata(dt16))
    End Sub

    Public Sub New()
        ' DuplicateCommand's initializer has already run when the constructor body starts, so the
        ' array holds a real command.
        ItemCommands = {EditCommand, DuplicateCommand, DeleteCommand}
    End Sub

    Public ReadOnly Property DuplicateCommand As New Comando(ValmeZo.Language.Literals.Duplicate, AddressOf DuplicateItem)

    Private Sub DuplicateItem(item As IChatAssistant)
        Dim clon = item.SydadexClone()
        ' The clone would otherwise carry the original's name. The new name comes from
        ' NextAvaliableName applied to the names already in Items.
        clon.Name = Items.NextAvaliableName(Function(i) i.Name, clon.Name)
        AddItem(clon)
    End Sub

    Protected Overrides Function CreateNewItem() As IChatAssistant
        Dim a As New ChatAssistant With {
            .Skill = ChatAssistant.CreateDefaultSkillTemplate(Nothing)
        }

        ' The assistant is built before the dialog so that the dialog edits it directly. A
        ' declined dialog yields Nothing, so the caller gets no new item.
        If PanelApiAssistant.ShowDialog(a, Project) Then
            Return a
        End If
        Return Nothing
    End Function

    Protected Overrides Function EditItem(item As IChatAssistant) As IChatAssistant
        If PanelApiAssistant.ShowDialog(item, Project) Then
            Return item
        End If
        Return Nothing

    End Function

End Class
End Namespace
