' Collects a name, access key, secret key and region for a new Amazon profile and registers it on
' save. The list of current profiles passed to Show is used only to refuse duplicate names. Any
' failure in validation or registration shows a message and returns False, keeping the panel open.
Imports System.Windows
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Sql

Namespace Paneles

    ''' <summary>
    ''' Interaction logic for PanelNewAmazonProfile.xaml
    ''' </summary>
    Partial Public Class PanelNewAmazonProfile

        Inherits PanelBase

        Public Property ProfileName As String
        Public Property AccessKey As String
        Public Property SecretKey As String
        Public Property Region As String
        ''' <summary>
        ''' May be Nothing; EmptyIfNull below treats that as having no profiles.
        ''' </summary>
        Private ReadOnly ExistingProfiles As IEnumerable(Of AmazonProfile)

        Private Sub New(ByVal currentProfiles As IEnumerable(Of AmazonProfile))
            MyBase.New(ValmeZo.Language.Literals.AmazonProfile)
            Me.InitializeComponent()
            Me.ExistingProfiles = currentProfiles
            Me.StartSize = New Size(MinWidth, MinHeight)
            '***
            Me.MostrarBtnCancelar = False
            Me.IsHeightSizable = False
            Me.IsWidthSizable = False
            '***
            Me.DataContext = New Clon(Me)
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            ' Only null or empty names are rejected here; whitespace-only names pass.
            If Me.ProfileName.IsNullOrEmpty Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheNameMustBeSpecified)
                Return False
            End If
            ' Any existing profile whose name matches by IsEqual stops the save.
            If Me.ExistingProfiles.EmptyIfNull.Any(Function(profile) profile.Name.IsEqual(ProfileName)) Then
                UserInteraction.Box(String.Format(ValmeZo.Language.Literals.TheProfileParameterAlreadyExistsDoYouWantToOverwriteIt, ProfileName))
                Return False
            End If
            '***
            Try
                ' The region text is converted to an endpoint here, so a bad region and a failed
                ' registration end up in the same Catch.
                AmazonProfiles.RegisterProfile(Me.ProfileName, Me.AccessKey, Me.SecretKey, Me.Region.ToRegionEndpoint)
                Return True
            Catch ex As Exception
                UserInteraction.Box(ex)
                Return False
            End Try
        End Function

        Public Shared Function Show(ByVal currentProfiles As IEnumerable(Of AmazonProfile)) As Boolean
            Return VentanaBase.MostrarVentana(New PanelNewAmazonProfile(currentProfiles))
        End Function

    End Class

End Namespace
