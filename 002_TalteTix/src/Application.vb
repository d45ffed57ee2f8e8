' Defines the application object: the process ends once the last window closes, and the main
' window hosts a panel operations manager with default views under a fixed theme palette.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DevExpress.Xpf.Core

Public Class Application
   Inherits SydadexApplication

   Public Sub New()
      MyBase.New()
      ShutdownMode = System.Windows.ShutdownMode.OnLastWindowClose

   End Sub

   Public Overloads Overrides Function NewMainWindow() As System.Windows.Window
      Return VentanaBase.Create(PanelOperationsManager.Create(True, PanelOperationsManagerViews.Default))
   End Function

   Public Overrides ReadOnly Property ThemePaletteName As String
      Get
         Return PredefinedThemePalettes.RedWine.Name
      End Get
   End Property

End Class
