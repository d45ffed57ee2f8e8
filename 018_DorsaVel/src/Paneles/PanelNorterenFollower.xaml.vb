' Modal panel that shows and edits one Norteren project follower. The follower record is bound as
' the view model, and its role text is parsed into the UserRole enum. When the dialog is accepted,
' Show builds a new follower record from the edited values; when it is cancelled, the original
' object comes back unchanged.
Imports System.Windows
Imports Sydadex.API.Norteren
Imports ValmeZo
Imports Sydadex.Sql

Namespace Paneles

    Partial Public Class PanelNorterenFollower
        Inherits PanelBase

        <ModelProperty>
        Public Property Follower As String

        <ModelProperty>
        Public Property Name As String

        <ModelProperty>
        Public Property Mail As String

        Public Property UserRole As Sydadex.API.Norteren.UserRole

        Private Sub New(ByVal followerData As ProjectData_Followers)
            MyBase.New(Common.Language.Literals.User)
            Me.InitializeComponent()
            Me.UserRole = followerData.UserRole.ToEnum(Of Sydadex.API.Norteren.UserRole)(Nothing)
            Me.StartSize = New Size(360, MyBase.MinHeight)
            Me.IsHeightSizable = False
            Me.AcceptIconVisible = False
            EstablecerViewModel(followerData, False)
        End Sub

        Public Shared Function Show(ByVal follower As ProjectData_Followers) As ProjectData_Followers
            Dim panel As New PanelNorterenFollower(follower)
            If panel.ShowDialog() Then
                ' A new object is returned rather than changing the argument, and the role is
                ' stored back as the enum's name text.
                Return New ProjectData_Followers() With {.Follower = panel.Follower, .Mail = panel.Mail, .Name = panel.Name, .UserRole = panel.UserRole.ToString}
            Else
                Return follower
            End If
        End Function

    End Class

End Namespace
