' Holds the signed-in user's access and refresh tokens plus the home data fetched with
' NorterenClient. A shared Current instance is watched through two shared events. Building a token
' from a JSON token response starts a background read of home data, which stores the result,
' caches it to a file and notifies listeners only while that instance is still Current. Claim
' dates come from the access-token payload on every access, and Save persists only the encrypted
' refresh token.
Imports System.IO
Imports Sydadex.API.Norteren
Imports Sydadex.Sql

Public Class WebToken

#Region "Onjeto principal"
	Public Shared Event NorterenDataChanged As EventHandler
	Public Shared Event WebTokenChanged As EventHandler
	Private Shared _Current As WebToken
	Public Shared Property Current As WebToken
		Get
			Return _Current
		End Get
		Set(value As WebToken)
			Dim oldToken = _Current
			_Current = value

			' The comparison is by reference, so equal but separate HomeData objects count as a
			' change. Nothing on both sides counts as unchanged. WebTokenChanged is raised on
			' every set.
			If value?.NorterenHomeData IsNot oldToken?.NorterenHomeData Then
				RaiseEvent NorterenDataChanged(Nothing, EventArgs.Empty)
			End If

			RaiseEvent WebTokenChanged(Nothing, EventArgs.Empty)
		End Set
	End Property
#End Region

#Region "Token de acceso"
	Public Property AccessToken As String
	Public Property RefreshToken As String

	Public ReadOnly Property AuthenticationTime As Date?
		Get
			Return GetDate("auth_time")
		End Get
	End Property

	Public ReadOnly Property IssuetAt As Date?
		Get
			Return GetDate("iat")
		End Get
	End Property

	Public ReadOnly Property ExpirationTime As Date?
		Get
			Return GetDate("exp")
		End Get
	End Property

	''' <summary>
	''' Decodes the payload on each call and reads the claim as text. It then parses it as a Long
	''' and converts it through UnixEpochToDateTime and ToLocalTime. A missing payload or claim
	''' gives Nothing, and a non-numeric claim makes Long.Parse throw.
	''' </summary>
	Private Function GetDate(ByVal propName As String) As Date?
		Dim payload = JsonWebTokens.GetPayload(AccessToken)
		Dim time As String = CStr(payload?.GetIfExists(propName))
		If time IsNot Nothing Then
			Return Long.Parse(time).UnixEpochToDateTime.ToLocalTime
		End If
		Return Nothing
	End Function

#End Region

#Region "Constructores"
	Public Sub New(ByVal accessToken As String)
		Me.AccessToken = accessToken
	End Sub

	''' <summary>
	''' Missing fields stay Nothing. The home data read runs on the thread pool without being
	''' awaited, so NorterenHomeData may still fall back to the cache right after construction, and
	''' TryReadNorterenData swallows failures.
	''' </summary>
	Public Sub New(ByVal jsonToken As Text.Json.JsonElement)
		Me.AccessToken = jsonToken.GetPropertyIfExists(Of String)("access_token")
		Me.RefreshToken = jsonToken.GetPropertyIfExists(Of String)("refresh_token")

		If Me.AccessToken IsNot Nothing Then
			Task.Run(Sub() TryReadNorterenData())
		End If
	End Sub
#End Region

#Region "Datos del token"
	Public ReadOnly Property UserId As String
		Get
			Return AccessToken?.JwtWebTokenUserId
		End Get
	End Property

	Public ReadOnly Property Username As String
		Get
			Return AccessToken?.JwtWebTokenUserName
		End Get
	End Property

	' Se llama así para que copie GoogleAuth
	Public ReadOnly Property DisplayName As String
		Get
			Return SydadexUserName
		End Get
	End Property

	Public ReadOnly Property SydadexUserName As String
		Get
			' Any failure of the mail lookup falls back to the first ten characters of the access
			' token.
			Try
				Return NorterenUserPool.Pool.GetMail(AccessToken)
			Catch ex As Exception
				Return AccessToken.Left(10)
			End Try
		End Get
	End Property

	Public ReadOnly Property AuthorizationHeader As String
		Get
			Return AccessToken
		End Get
	End Property
#End Region

	''' <summary>
	''' Requires a refresh token, or it throws. Any old file is removed and its directory created
	''' before the encrypted text is written.
	''' </summary>
	Public Sub Save(ByVal file As FileInfo)
		If RefreshToken Is Nothing Then Throw New NotExpectedException
		file.DeleteIfExists
		file.Directory.CreateIfNotExists

		file.WriteText(RefreshToken.Encrypt)
	End Sub

#Region "Norteren"
	Public Sub TryReadNorterenData()
		Try
			ReadNorterenData()
		Catch ex As Exception
			ex.ExcepcionSilenciosa()
		End Try
	End Sub

	''' <summary>
	''' Errors are rethrown to the caller, and TryReadNorterenData wraps this for background use.
	''' The event in the Finally block fires only for the Current instance, so a read finishing on a
	''' replaced token stays silent.
	''' </summary>
	Public Sub ReadNorterenData()
		Dim norterenHomeData As HomeData = Nothing
		Try
			Dim client As New NorterenClient(Me)

			norterenHomeData = client.GetHomeData
		Catch ex As Exception
			Throw
		Finally
			' This also runs on failure and leaves both fields Nothing, so NorterenHomeData falls
			' back to the cached file. The file is rewritten only after a successful read.
			UpdatedNorterenData = norterenHomeData
			NotUpdatedNorterenData = norterenHomeData
			If norterenHomeData IsNot Nothing Then
				Dim norterenHomeFile = NorterenUserPool.DesktopApplicationClient.NorterenHomeFile
				norterenHomeFile.Directory.CreateIfNotExists()
				norterenHomeFile.WriteText(norterenHomeData.JsonSerialize)
			End If
			If Me Is Current Then RaiseNorterenDataChanged()
		End Try
	End Sub

	Private Shared Sub RaiseNorterenDataChanged()
		RaiseEvent NorterenDataChanged(Nothing, EventArgs.Empty)
	End Sub

	''' <summary>
	''' A read sets both fields to the same result. IsNorterenDataUpdated reports only
	''' UpdatedNorterenData.
	''' </summary>
	Private UpdatedNorterenData As HomeData
	Private NotUpdatedNorterenData As HomeData
	Public ReadOnly Property IsNorterenDataUpdated As Boolean
		Get
			Return UpdatedNorterenData IsNot Nothing
		End Get
	End Property

	''' <summary>
	''' Fresh data wins, then the second field. While no read has succeeded, each access
	''' deserializes the cached home file again.
	''' </summary>
	Public ReadOnly Property NorterenHomeData As HomeData
		Get
			Return If(UpdatedNorterenData,
				NotUpdatedNorterenData.IfIsNull(Function() NorterenUserPool.DesktopApplicationClient.NorterenHomeFile.TryJsonDeserialize(Of HomeData)))
		End Get
	End Property
#End Region

#Region "Métodos estáticos"
	Public Shared Function ReadToken() As WebToken
		Return ReadToken(NorterenUserPool.DesktopApplicationClient)
	End Function

	''' <summary>
	''' Assigns Current even when the result is Nothing, which raises WebTokenChanged. A Nothing
	''' client also clears Current.
	''' </summary>
	Public Shared Function ReadToken(ByVal client As CognitoApplicationClient) As WebToken
		Current = client?.ReadToken
		Return Current
	End Function

	''' <summary>
	''' Unlike ReadToken, a Nothing client returns early and leaves Current untouched.
	''' </summary>
	Public Shared Async Function Authenticate(ByVal client As CognitoApplicationClient) As Task(Of WebToken)
		If client Is Nothing Then Return Nothing

		Current = Await client.Authenticate()

		Return Current
	End Function
#End Region
End Class
