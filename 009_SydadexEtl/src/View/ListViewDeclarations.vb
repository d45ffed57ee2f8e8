' Lists the SQL declaration files of a project, each shown with its icon, relative path and a
' foreground colour taken from its view model. New entries come from a multi-select file dialog
' opened in the project's Carpeta. Each item can be viewed read-only, checked for errors or
' warnings, or removed from the list after confirmation. Project must be set before adding,
' because both the dialog and the new view models use it.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Public Class ListViewDeclarations
    Inherits ListViewBase(Of DeclarationViewModel)

    Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register(NameOf(Project), GetType(Proyecto), GetType(ListViewDeclarations))
    Public Property Project As Proyecto
        Get
            Return GetValue(ProjectProperty)
        End Get
        Set(ByVal value As Proyecto)
            SetValue(ProjectProperty, value)
        End Set
    End Property

    Public Overrides ReadOnly Property Caption As String
        Get
            Return Nothing
        End Get
    End Property

    Shared Sub New()
        OverrideTemplate(GetType(ListViewDeclarations))
        Dim p16 = New FrameworkElementFactory(GetType(ImagenConTexto))
        p16.SetValue(ImagenConTexto.ImageSourceProperty, New Binding(NameOf(DeclarationViewModel.Icon)))
        p16.SetValue(ImagenConTexto.ImageSizeProperty, 16.0)
        p16.SetValue(ImagenConTexto.TextProperty, New Binding(NameOf(DeclarationViewModel.RelativePath)))
        p16.SetValue(Control.ForegroundProperty, New Binding(NameOf(DeclarationViewModel.Foreground)))
        Dim dt16 As New DataTemplate With {.VisualTree = p16}
        ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewDeclarations), New FrameworkPropertyMetadata(dt16))
    End Sub

    Public Sub New()
        ' These replace the base command sets. The command properties used in the second array are
        ' already initialized when this runs, because property initializers run before the
        ' constructor body.
        ListViewCommands = {NewItemCommand}
        ItemCommands = {ViewFileCommand, ShowWarningCommand, ShowErrorCommand, DeleteCommand}
    End Sub

    Public ReadOnly Property ViewFileCommand As New Comando(ValmeZo.Language.Literals.Show, AddressOf ViewFile) With {
        .Icono = Recursos.BitmapImage("/Resources/img/16x16/view.png")
        }

    ''' <summary>
    ''' The second delegate decides whether the command applies. It applies only to items with
    ''' HasErrors set, and for those the item's Exception is shown.
    ''' </summary>
    Public ReadOnly Property ShowErrorCommand As New Comando(ValmeZo.Language.Literals.ShowError, Sub(item As DeclarationViewModel) UserInteraction.Box(item.Exception), Function(item As DeclarationViewModel) item IsNot Nothing AndAlso item.HasErrors) With {
       .Icono = Recursos.BitmapImage("/Resources/img/16x16/error.png"),
        .BindVisibility = True
        }

    ''' <summary>
    ''' Applies only when the file holds more than declarations, and shows a fixed message rather
    ''' than details.
    ''' </summary>
    Public ReadOnly Property ShowWarningCommand As New Comando(ValmeZo.Language.Literals.ShowWarnings, Sub(item As DeclarationViewModel) UserInteraction.Box(ValmeZo.Language.Literals.TheFileDoesNotOnlyContainsDeclarations), Function(item As DeclarationViewModel) item IsNot Nothing AndAlso Not item.HasOnlyDeclarations) With {
       .Icono = Recursos.BitmapImage("/Resources/img/16x16/warning.png"),
        .BindVisibility = True
        }

    Private Sub ViewFile(item As DeclarationViewModel)
        Dim o = New PanelRenreVoOptions With {
            .Title = item.File.Name,
            .IsReadOnly = True,
            .Size = New Size(800, 600)
        }
        ' The whole file is read on every call and shown in a read-only 800 by 600 SQL panel
        ' titled with the file name.
        PanelSql.ShowDialog(item.File.ReadAllText, o)
    End Sub

    Protected Overrides Sub OnItemDoubleClick(item As DeclarationViewModel)
        ViewFile(item)
    End Sub

    Protected Overrides Function CreateNewItem() As DeclarationViewModel
        Dim fis = OpenFileDialog.SelectMultipleFiles(New OpenFileDialogOptions With {
                .CheckFileExists = True,
                .Extensions = {FileExtensions.sql},
                .InitialDirectory = Project.Carpeta,
                .IsMultiselect = True,
                .Title = ValmeZo.Language.Literals.Declarations
                })

        ' EmptyIfNull lets a Nothing result from the dialog run the loop zero times. Each file
        ' becomes its own view model tied to Project.
        For Each fi In fis.EmptyIfNull
            AddItem(New DeclarationViewModel(fi, Project))
        Next
        ' Nothing is returned because every selected file has already been added through AddItem
        ' above.
        Return Nothing
    End Function

    Protected Overrides Function EditItem(item As DeclarationViewModel) As DeclarationViewModel
        Throw New NotImplementedException()
    End Function

    Public Overrides Sub Delete(item As DeclarationViewModel)
        ' Only the list entry is removed; the file on disk is not touched here.
        If item IsNot Nothing AndAlso UserInteraction.Question(String.Format(ValmeZo.Language.Literals.AakWantRemoveParameterBetweenQuotesFromTheList, item.RelativePath)) Then
            Items.Remove(item)
        End If
    End Sub

End Class
End Namespace
