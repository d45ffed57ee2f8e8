' Process-wide holder of the application's read-only state, reached through the Singleton instance
' because the constructor is private. Panel and column view models ask IsReadOnly whether a
' dashboard may be edited.
Imports ValmeZo
Imports ValmeZo.Model
Imports Sydadex.Sql
Imports DorsaVel
Imports System.ComponentModel

Namespace BellaLin.View
    Public NotInheritable Class GlobalViewModel
        Inherits NotifyPropertyChanged

        Public Shared Property Singleton As New GlobalViewModel

        Private ReadOnly Property UserProperties As AnalysisUserProperties
            Get
                Return SydadexApplication.Current?.UserProperties
            End Get
        End Property

        Public Property ReadOnlyMode As Boolean
            Get
                ' Precedence is as follows: a command-line analysis mode forces false, and a
                ' command-line viewer mode forces true. Otherwise the result is true if the flavor
                ' is read-only or if the user setting is on, and a missing user setting counts as
                ' false.
                Return If(Application.IsAnalysisModeForcedByCommandlineArgs, False, If(Application.IsViewerModeForcedByCommandlineArgs, True, Flavor.IsReadOnly OrElse (UserProperties?.ReadOnlyMode).ByDefaultFalse))
            End Get
            Set(value As Boolean)
                ' Writes the user setting even when a command-line override or the flavor makes
                ' the getter ignore it.
                UserProperties.ReadOnlyMode = value
                RaisePropertyChanged()
            End Set
        End Property

        Public ReadOnly Property Flavor As AnalysisFlavor
            Get
                Return Application.Flavor()
            End Get
        End Property

        Private Sub New()
        End Sub

        Public Function IsReadOnly(dashboard As Dashboard) As Boolean
            ' A null dashboard counts as editable unless the global mode is on.
            Return If(ReadOnlyMode, True, (dashboard?.IsReadOnly).ByDefaultFalse)
        End Function

    End Class
End Namespace
