Imports System.Collections.ObjectModel
Imports Amazon.Runtime.CredentialManagement
Imports DralaZa

Namespace Paneles

    ''' <summary>
    ''' Chooses the AWS profile of the options among the profiles of the AWS credentials store;
    ''' a new one is registered there with <see cref="PanelNewAmazonProfile"/>.
    ''' </summary>
    Partial Public Class PanelAmazonProfileSelector
        Inherits PanelBase

        Public ReadOnly Property Profiles As New ObservableCollection(Of AmazonProfile)
        Public Property SelectedProfile As AmazonProfile

        Private Sub New(profile As AmazonProfile)
            MyBase.New(ValmeZo.Language.Literals.AmazonProfile)
            Me.InitializeComponent()
            Me.StartSize = New Size(350, 300)
            LoadProfiles(profile?.Name)
            Me.DataContext = New Clon(Me)
        End Sub

        Private Sub LoadProfiles(selectedName As String)
            Profiles.Clear()
            Profiles.AddRange(New SharedCredentialsFile().ListProfiles().Select(Function(p) New AmazonProfile With {.Name = p.Name, .Region = p.Region?.SystemName}))
            SelectedProfile = Profiles.FirstOrDefault(Function(p) p.Name.IsEqual(selectedName))
        End Sub

        Public ReadOnly Property NewProfileCommand As New Comando(AddressOf NewProfile)
        Private Sub NewProfile()
            Dim names = Profiles.Select(Function(p) p.Name).ToList
            If PanelNewAmazonProfile.Show(Profiles.ToList) Then
                ' The new profile is the one the store didn't hold before.
                LoadProfiles(New SharedCredentialsFile().ListProfileNames().FirstOrDefault(Function(n) Not names.Contains(n)))
                Me.NotifySomePropertiesMightHaveChanged()
            End If
        End Sub

        ''' <summary>
        ''' The selected profile, Nothing when none is selected. Cancelling keeps the profile passed in
        ''' (Nothing when it names none).
        ''' </summary>
        Public Shared Function Show(profile As AmazonProfile) As AmazonProfile
            Dim pnl As New PanelAmazonProfileSelector(profile)
            If VentanaBase.MostrarVentana(pnl) Then Return pnl.SelectedProfile
            Return If(profile?.Name.IsNullOrEmpty, Nothing, profile)
        End Function

    End Class

End Namespace
