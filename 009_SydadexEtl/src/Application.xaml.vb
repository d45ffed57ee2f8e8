' The ETL application built on SydadexApplication: it opens View.MainWindow as its main window,
' loads user properties through EtlUserProperties, and defines the command identifiers that other
' modules use to tag commands.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports Sydadex.Etl.View
Imports ComandoMenu = DorsaVel.Comando
Imports DorsaVel.Comando

Namespace Sydadex.Etl

Partial Public Class Application
    Inherits SydadexApplication


    Public Const ExecuteCommandId As String = "EXECUTE"
    Public Const OpenInEditorCommandId As String = "OpenInEditor"
    Public Const LastLogsCommandId As String = "LastLogs"

    Public Overrides Function NewMainWindow() As Window
        Return New View.MainWindow
    End Function

    Public Shared Shadows ReadOnly Property UserProperties As EtlUserProperties
        Get
            ' CType throws InvalidCastException unless the running application's UserProperties is
            ' an EtlUserProperties, which is the kind ReadUserProperties supplies.
            Return CType(SydadexApplication.Current.UserProperties, EtlUserProperties)
        End Get
    End Property

    Protected Overrides Function ReadUserProperties() As IUserProperties(Of RecentFile)
        Return EtlUserProperties.Read()
    End Function

End Class

End Namespace
