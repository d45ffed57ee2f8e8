''' <summary>
''' A folder: its path, and a button that picks it with the folder dialog. Carpeta is bound two-way by default.
''' </summary>
Public Class ControlCarpetas
    Inherits DockPanel

    ''' <summary>
    ''' Two-way by default, so picking a folder or leaving the text box updates the bound source;
    ''' OnCarpetaChanged writes the path back into Ruta.
    ''' </summary>
    Public Shared ReadOnly CarpetaProperty As DependencyProperty = DependencyProperty.Register(NameOf(Carpeta), GetType(DirectoryInfo), GetType(ControlCarpetas),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnCarpetaChanged))

    Private ReadOnly Ruta As New TextBox
    ''' <summary>
    ''' True only while OnCarpetaChanged writes Ruta.Text, so SetFromText does not then set Carpeta
    ''' again.
    ''' </summary>
    Private Updating As Boolean

    Public Sub New()
        Dim boton As New Button With {.Content = "...", .Margin = New Thickness(3, 0, 0, 0), .Padding = New Thickness(5, 0, 5, 0)}
        DockPanel.SetDock(boton, Dock.Right)
        AddHandler boton.Click, Sub() Seleccionar()
        AddHandler Ruta.LostFocus, Sub() SetFromText()
        Children.Add(boton)
        Children.Add(Ruta)
    End Sub

    Public Property Carpeta As DirectoryInfo
        Get
            Return GetValue(CarpetaProperty)
        End Get
        Set(value As DirectoryInfo)
            SetValue(CarpetaProperty, value)
        End Set
    End Property

    Private Sub Seleccionar()
        ' The dialog opens on the current folder over this control's window; a Nothing result
        ' leaves Carpeta unchanged.
        Dim d = SelectFolderDialog.SelectFolder(New SelectFolderDialogOptions With {.InitialDirectory = Carpeta, .CallingWindow = Window.GetWindow(Me)})
        If d IsNot Nothing Then Carpeta = d
    End Sub

    Private Sub SetFromText()
        If Updating Then Return
        ' Blank text clears Carpeta; otherwise the trimmed text, so " C:\Datos " becomes
        ' "C:\Datos", is taken as the folder whether or not it exists.
        Carpeta = If(String.IsNullOrWhiteSpace(Ruta.Text), Nothing, New DirectoryInfo(Ruta.Text.Trim))
    End Sub

    Private Shared Sub OnCarpetaChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim c = DirectCast(d, ControlCarpetas)
        c.Updating = True
        c.Ruta.Text = TryCast(e.NewValue, DirectoryInfo)?.FullName
        c.Updating = False
    End Sub

End Class
