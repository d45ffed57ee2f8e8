''' <summary>
''' The context the screens run in (Current): the running application and its main window.
''' </summary>
Public Class ContextoVisual

    Public Shared ReadOnly Property Current As New ContextoVisual

    Public ReadOnly Property Application As SydadexApplication
        Get
            Return SydadexApplication.Current
        End Get
    End Property

    Public ReadOnly Property MainWindow As Window
        Get
            Return System.Windows.Application.Current?.MainWindow
        End Get
    End Property

End Class
