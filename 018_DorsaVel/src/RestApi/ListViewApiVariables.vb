' Shows a list of SqlVariable items, each drawn as a message icon beside its Name, and opens
' PanelApiVariable to create or edit them against the bound catalog. The shared constructor sets
' the per-type item template once. The instance constructor limits the per-item commands to edit
' and delete. Deleting removes the variable straight from the list's DataTarget.
Imports ValmeZo.Language
Imports DralaZa
Imports System.Windows
Imports DorsaVel.Controls

Namespace RestApi
Public Class ListViewApiVariables

    Inherits ListViewBase(Of SqlVariable)

    Public Shared ReadOnly CatalogProperty As DependencyProperty = DependencyProperty.Register("Catalog", GetType(Common.ICommonCatalog), GetType(ListViewApiVariables))

    Public Property Catalog As Common.ICommonCatalog
        Get
            Return GetValue(CatalogProperty)
        End Get
        Set(value As Common.ICommonCatalog)
            SetValue(CatalogProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs once before the first instance; the template becomes this type's default item template
    ''' without touching other ListViewBase(Of SqlVariable) subclasses.
    ''' </summary>
    Shared Sub New()

        ListViewBase(Of SqlVariable).OverrideTemplate(GetType(ListViewApiVariables))

        Dim vis As New FrameworkElementFactory(GetType(ImagenConTexto))
        vis.SetValue(ImagenConTexto.ImageSourceProperty, Recursos.BitmapImage("/Resources/img/16x16/message.png"))
        vis.SetValue(ImagenConTexto.ImageSizeProperty, 16.0)
        vis.SetValue(ImagenConTexto.TextProperty, New System.Windows.Data.Binding("Name"))

        Dim template As New DataTemplate
        template.VisualTree = vis

        ListViewBase(Of SqlVariable).ItemTemplatePropertyKey.OverrideMetadata( _
           GetType(ListViewApiVariables), New FrameworkPropertyMetadata(template))

    End Sub

    Public Overrides ReadOnly Property Caption As String
        Get
            Return Literals.Variables
        End Get
    End Property

    Public Overrides ReadOnly Property ButtonNewCaption As String
        Get
            Return Literals.NewVariable
        End Get
    End Property

    Public Sub New()
        ' Only these two commands are offered on each item; the new-item caption comes from
        ' ButtonNewCaption instead.
        Me.ItemCommands = {Me.EditCommand, Me.DeleteCommand}
        Me.EditCommand.Name = Literals.Modify

    End Sub

    Protected Overrides Function CreateNewItem() As SqlVariable
        Dim de As New SqlVariable
        ' A variable is returned for adding only when the panel is accepted; otherwise Nothing.
        If PanelApiVariable.Show(de, Catalog) Then Return de
        Return Nothing
    End Function

    Protected Overrides Function EditItem(item As SqlVariable) As SqlVariable
        ' The variable is changed in place, so the panel's result is ignored.
        PanelApiVariable.Show(item, Catalog)

        Return Nothing
    End Function

    Public Overrides Sub Delete(item As SqlVariable)
        ' Removes the item from the bound collection without any confirmation step here.
        MyBase.DataTarget.Remove(item)
    End Sub

End Class
End Namespace
