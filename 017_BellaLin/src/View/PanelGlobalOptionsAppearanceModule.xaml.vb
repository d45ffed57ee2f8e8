' Lets the user edit three global appearance flags: dark mode, read-only mode and beta features.
' The constructor copies them from the current user's AnalysisUserProperties. SaveChanges pushes
' them into GlobalViewModel and Wpf.GlobalApplicationViewModel, and saves the user properties only
' in one combination of changes.
Imports BellaLin.Models
Imports Sydadex.Sql

Namespace BellaLin.View
Public Class PanelGlobalOptionsAppearanceModule

#Region "Propiedades"

    Public Property UseDarkMode As Boolean

    Public Property ReadOnlyMode As Boolean

    Public Property ShowBetaFeatures As Boolean

#End Region

#Region "Constructor"

    Public Sub New(options As Wpf.Paneles.PanelModuleOptions)

        InitializeComponent()

        With CType(Wpf.SydadexApplication.Current.UserProperties, AnalysisUserProperties)

            Me.UseDarkMode = .UseDarkMode
            Me.ReadOnlyMode = .ReadOnlyMode
            Me.ShowBetaFeatures = .ShowBetaFeatures

        End With

    End Sub

#End Region

#Region "Métodos"

    Public Overrides Sub SaveChanges()

        Dim GlobalModel = GlobalViewModel.Singleton
        Dim GlobalApplicationViewModel = Wpf.GlobalApplicationViewModel.Singleton


        ' The change flags are computed before the assignments below, so they compare the values
        ' already held by the view models with the edited ones.
        Dim SaveReadOnlyMode = (GlobalModel.ReadOnlyMode <> ReadOnlyMode)
        Dim SaveShowBetaFeatures = (GlobalApplicationViewModel.ShowBetaFeatures <> ShowBetaFeatures)
        ' Saving happens only when dark mode equals the held value and read-only or beta mode
        ' changed. For example, toggling only ShowBetaFeatures saves; toggling only dark mode does
        ' not.
        Dim SaveDarkMode =
            GlobalApplicationViewModel.UseDarkMode = UseDarkMode AndAlso
            (SaveReadOnlyMode OrElse SaveShowBetaFeatures)

        GlobalModel.ReadOnlyMode = ReadOnlyMode
        GlobalApplicationViewModel.ShowBetaFeatures = ShowBetaFeatures
        GlobalApplicationViewModel.UseDarkMode = UseDarkMode

        If SaveDarkMode = True Then
            Wpf.SydadexApplication.Current.UserProperties.Cast(Of AnalysisUserProperties).Save()
        End If

    End Sub

    Public Overrides Function CanSaveChanges() As Boolean
        Return True
    End Function

#End Region

End Class
End Namespace
