' Adds a user, looked up by the e-mail typed into Follower, as a follower of a project through a
' Norteren client built from the caller's token. GuardarCambios does the lookup and the add and
' keeps the returned follower in a field. Show reads that field after an accepted dialog and
' combines it with the chosen role. A cancelled dialog makes Show return Nothing.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.API.Norteren

Namespace Paneles

    ''' <summary>
    ''' Interaction logic for PanelNewNorterenProjectFollower.xaml
    ''' </summary>
    Partial Public Class PanelNewNorterenProjectFollower

        Inherits PanelBase

        Public Property Follower As String

        ''' <summary>
        ''' Defaults to User; this role is not sent to AddFollower and only appears in Show's
        ''' result.
        ''' </summary>
        Public Property UserRole As Sydadex.API.Norteren.UserRole = Sydadex.API.Norteren.UserRole.User

#Region "Constructor"
        ''' <summary>
        ''' El token de conexión.
        ''' </summary>
        Private ReadOnly ConnectionToken As Common.WebToken

        ''' <summary>
        ''' La clave identificativa del proyecto a modificar.
        ''' </summary>
        Private ReadOnly ProjectKey As String
#End Region

        Private Sub New(ByVal token As Common.WebToken, ByVal projectId As String)
            MyBase.New(ValmeZo.Language.Literals.NewUser)
            Me.InitializeComponent()
            Me.ConnectionToken = token
            Me.ProjectKey = projectId
            ' Fixed start width of 375 with the minimum height.
            Me.StartSize = New Size(375, MinHeight)
            '***
            Me.IsHeightSizable = False
            Me.AcceptIconVisible = False
            '***
            DataContext = New Clon(Me)
        End Sub

        Private NorterenFollower As Follower

        Public Overrides Function GuardarCambios() As Boolean
            ' Cleared first so a failed attempt cannot leave a follower from an earlier attempt.
            Me.NorterenFollower = Nothing
            Try
                ' A new client is created on each save attempt.
                Dim client = Me.ConnectionToken.CreateNorterenClient
                ' The Follower text is used as the e-mail address to search for.
                Dim norterenUser = client.GetUserByMail(Follower)
                '----
                If norterenUser Is Nothing Then
                    UserInteraction.Box(String.Format(ValmeZo.Language.Literals.ParameterBetweenQuotesIsNotAValidUser, Follower))
                    Return False
                End If
                '----
                Me.NorterenFollower = client.AddFollower(Me.ProjectKey, norterenUser)
                Return True
            Catch ex As Exception
                UserInteraction.Box(ex)
                Return False
            End Try
        End Function

        Public Shared Function Show(ByVal token As Common.WebToken, ByVal projectId As String) As ProjectData_Followers
            Dim panel As New PanelNewNorterenProjectFollower(token, projectId)
            ' NorterenFollower is set only on the path where GuardarCambios returns True.
            If ExtensionesDePanelBase.ShowDialog(panel) Then
                ' The role is returned as the enum member's name, produced by ToString.
                Return New ProjectData_Followers With {
                    .Follower = panel.NorterenFollower.Follower,
                    .UserRole = panel.UserRole.ToString
                }
            End If
            Return Nothing
        End Function
    End Class

End Namespace
