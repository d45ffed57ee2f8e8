' Builds SQL Server connection strings as semicolon-joined key=value pairs. The three public
' overloads choose Windows integrated security, a SQL login, or an attached database file, and
' each one hands its arguments to one private builder. That builder adds only the pieces that are
' not Nothing, always adds Integrated Security, Encrypt=True and TrustServerCertificate=True, and
' adds a timeout only when one is given. The private constructor keeps the class from being
' instantiated.
Imports Microsoft.Data.SqlClient
Imports Sydadex.Sql

Public MustInherit Class SqlConnectionStringBuilder
	Implements IStatic

	Private Sub New()
	End Sub

	''' <summary>
	''' Every text value goes through EncodeForConnectionString before it is inserted. The pairs
	''' keep a fixed order: Data Source, AttachDbFilename, Initial Catalog, Integrated Security,
	''' User ID, Password, Encrypt, TrustServerCertificate, Connect Timeout.
	''' </summary>
	Private Shared Function GetConnection(ByVal serverName As String, ByVal db As String, ByVal integrated As Boolean, ByVal userName As String, ByVal password As String, ByVal file As IO.FileInfo, ByVal connectionTimeout As Integer?) As String
		Dim parts As New List(Of String)
		If serverName IsNot Nothing Then parts.Add(String.Format("Data Source={0}", serverName.EncodeForConnectionString).NoTranslate)
		If file IsNot Nothing Then parts.Add(String.Format("AttachDbFilename={0}", file.FullName.EncodeForConnectionString).NoTranslate)
		If db IsNot Nothing Then parts.Add(String.Format("Initial Catalog={0}", db.EncodeForConnectionString).NoTranslate)
		' This key is written even when a user and password follow, so it states the mode
		' explicitly.
		parts.Add(String.Format("Integrated Security={0}", If(integrated, "True", "False")).NoTranslate)
		If userName IsNot Nothing Then parts.Add(String.Format("User ID={0}", userName.EncodeForConnectionString).NoTranslate)
		If password IsNot Nothing Then parts.Add(String.Format("Password={0}", password.EncodeForConnectionString).NoTranslate)
		parts.Add("Encrypt=True")
		parts.Add("TrustServerCertificate=True")
		' With no value, the key is left out and the driver's default timeout applies.
		If connectionTimeout.HasValue Then parts.Add(String.Format("Connect Timeout={0}", connectionTimeout.Value).NoTranslate)
		Return String.Join(";", parts)
	End Function

	Public Shared Function GetConnection(ByVal serverName As String, ByVal db As String, Optional connectionTimeout As Integer? = Nothing) As String
		Return GetConnection(serverName, db, True, Nothing, Nothing, Nothing, connectionTimeout)
	End Function

	Public Shared Function GetConnection(ByVal serverName As String, ByVal db As String, ByVal userName As String, ByVal password As String, Optional connectionTimeout As Integer? = Nothing) As String
		Return GetConnection(serverName, db, False, userName, password, Nothing, connectionTimeout)
	End Function

	''' <summary>
	''' The attached file is placed by its FullName, and the connection uses integrated security.
	''' </summary>
	Public Shared Function GetConnection(ByVal serverName As String, ByVal db As String, ByVal attachFile As IO.FileInfo, Optional connectionTimeout As Integer? = Nothing) As String
		Return GetConnection(serverName, db, True, Nothing, Nothing, attachFile, connectionTimeout)
	End Function
End Class
