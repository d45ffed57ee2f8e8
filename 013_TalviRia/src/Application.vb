Imports DorsaVel

''' <summary>
''' The application of the server administrator (SydadexProducts.TalviRia): its main window is the
''' administration window.
''' </summary>
Public Class Application
    Inherits SydadexApplication

    Public Overrides Function NewMainWindow() As System.Windows.Window
        Return New View.MainWindow
    End Function

End Class
