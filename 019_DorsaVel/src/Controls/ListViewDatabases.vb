' Shows CronodoroDb items in a list, each drawn as a 16-pixel icon with its name and a tooltip of
' its directory's full path. The shared constructor builds that item template once for the type.
' The two overrides supply the base list with new items (chosen folder, then a confirmed
' configuration panel) and edited items.
Imports System.Windows
Imports ValmeZo.Language
Imports DralaZa

Namespace Controls

Public Class ListViewDatabases
    Inherits ListViewBase(Of CronodoroDb)

    Shared Sub New()
        OverrideTemplate(GetType(ListViewDatabases))
        Dim viewFactory = New FrameworkElementFactory(GetType(ImagenConTexto))
        viewFactory.SetValue(ImagenConTexto.ImageSourceProperty, Recursos.BitmapImage("/Resources/img/16x16/data.png"))
        viewFactory.SetValue(ImagenConTexto.ImageSizeProperty, 16.0)
        viewFactory.SetValue(ImagenConTexto.TextProperty, New System.Windows.Data.Binding("Name"))
        ' The path built with NameOf reads "Directory.FullName", so renaming either member breaks
        ' the build instead of silently breaking the binding.
        viewFactory.SetValue(FrameworkElement.ToolTipProperty, New System.Windows.Data.Binding($"{NameOf(CronodoroDb.Directory)}.{NameOf(System.IO.DirectoryInfo.FullName)}"))

        Dim template As New DataTemplate()
        template.VisualTree = viewFactory

        ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewDatabases), New FrameworkPropertyMetadata(template))
    End Sub


    Public Overrides ReadOnly Property Caption As String
        Get
            Return Literals.DatabasesColon
        End Get
    End Property

    ''' <summary>
    ''' Gives Nothing when the folder dialog is cancelled or the configuration panel returns False;
    ''' only a confirmed database is returned.
    ''' </summary>
    Protected Overrides Function CreateNewItem() As CronodoroDb
        Dim root = SelectFolderDialog.SelectFolder(New SelectFolderDialogOptions With {.CallingWindow = Window.GetWindow(Me)})

        If root IsNot Nothing Then

            Dim db = New CronodoroDb(root)
            Dim added = PanelDatabaseConfiguration.Show(db)
            If added Then

                Return db
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Edits the database in place and returns the same instance whatever the panel returns.
    ''' </summary>
    Protected Overrides Function EditItem(db As CronodoroDb) As CronodoroDb
        PanelDatabaseConfiguration.Show(db)
        Return db
    End Function

End Class

End Namespace
