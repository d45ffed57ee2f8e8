' Keeps to one MainWindow: Open reuses an open instance, restoring and activating it, and only
' otherwise builds one through Create, since the constructor is private.
Imports System.Windows
Imports Sydadex.Sql

Namespace Norteren

Partial Public Class MainWindow
    Inherits MainWindowBase

    Private Sub New()
        ' Set before InitializeComponent so XAML bindings resolve against the view model as
        ' elements are created.
        Me.DataContext = New MainWindowViewModel()
        InitializeComponent()
    End Sub

    Public Shared Function Create() As MainWindow
        Return New MainWindow()
    End Function

    Public Shared Sub Open()

        Dim existing = CronoApplication.Current.Windows.FirstOrDefaultOfType(Of MainWindow)()
        If existing IsNot Nothing Then

            If existing.WindowState = WindowState.Minimized Then
                ' A minimized window comes back maximized, not at its earlier normal size.
                existing.WindowState = WindowState.Maximized
            End If
            existing.Activate()
        Else
            Create().Show()
        End If

    End Sub

End Class

End Namespace
