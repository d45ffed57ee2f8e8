' Holds the result of one nuget upload, as stored in a release log. The constructor records the
' current computer.
Imports Sydadex.Sql

''' <summary>
''' Clase serializable que guarda el resultado de una subida nuget.
''' </summary>
<SDL("RELEASE LOG")>
Public Class ReleaseLog
  Public Sub New()
    Me.ComputerName = ValmeZo.Device.ComputerName
  End Sub

  Public Const MsiSufix As String = "MSI"

  Public Property ReleaseMode As ReleaseMode
  Public Property Length As Long?
  Public Property Name As String
  Public Property StartTime As Date
  Public Property EndTime As Date?
  Public Property InitialVersion As Version
  Public Property Version As Version
  Public Property ComputerName As String
  Public Property ExpirationDate As Date?
  Public Property SetupName As String
  <DontSerializeDefaultValue> <DefaultValue(False)>
  Public Property Hide As Boolean

  Public Function IsNuget() As Boolean
    ' Both Nuget and WebNuget modes count as nuget releases.
    Return ReleaseMode = ReleaseMode.Nuget Or ReleaseMode = ReleaseMode.WebNuget
  End Function

  Public Function NugetName() As String
    If Not IsNuget() Then Return Nothing
    ' If Name is "App" and Version3 gives "1.2.3", the result is "App-1.2.3-full.nupkg". NugetUrl
    ' appends this name to its folder URL.
    Return String.Format("{0}-{1}-full.nupkg", Name, Version.Version3())
  End Function

End Class
