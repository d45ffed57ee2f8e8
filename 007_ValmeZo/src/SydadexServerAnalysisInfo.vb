' Holds what is known about an analysis server: its address, version and name, the server and IIS
' user domain names, the URLs for catalogs, reports, saving reports, logs and info, any syntax
' errors, the minimum supported BellaLin version, the authenticated user and the authentication
' mode.
Imports ValmeZo.Model
Imports Sydadex.Sql
Imports System.Security.Claims
Imports System.Text.Json.Serialization

Public Class SydadexServerAnalysisInfo
  Implements IServerAnalysisInfo

  Property ServerAddress As Uri Implements IServerAnalysisInfo.ServerAddress

  Property SydadexServerVersion As String Implements IServerAnalysisInfo.SydadexServerVersion
  Property Name As String Implements IServerAnalysisInfo.Name
  Property ServerDomainName As String Implements IServerAnalysisInfo.ServerDomainName
  Property IisUserDomainName As String Implements IServerAnalysisInfo.IisUserDomainName
  Property CatalogsUrl As Uri Implements IServerAnalysisInfo.CatalogsUrl
  Property ReportsUrl As Uri Implements IServerAnalysisInfo.ReportsUrl
  Property SaveReportUrl As Uri Implements IServerAnalysisInfo.SaveReportUrl
  Property LogsUrl As String Implements IServerAnalysisInfo.LogsUrl
  Property InfoUrl As String Implements IServerAnalysisInfo.InfoUrl
  Property SintaxErrors As IEnumerable(Of String) Implements IServerAnalysisInfo.SintaxErrors
  ''' <summary>
  ''' Always reads the local Device's guid; the setter discards its value, so assignments, e.g.
  ''' during deserialization, have no effect.
  ''' </summary>
  Property DeviceGuid() As String Implements IServerAnalysisInfo.DeviceGuid
    Get
      Return Device.DeviceGuid
    End Get
    Set(value As String)
    End Set
  End Property

  Property BellaLinMinimumSupportedVersion() As String Implements IServerAnalysisInfo.BellaLinMinimumSupportedVersion

  Property User As AuthenticatedUser Implements IServerAnalysisInfo.User

  Property AuthenticationMode As SydadexAuthenticationMode Implements IServerAnalysisInfo.AuthenticationMode

  ''' <summary>
  ''' Shared, read-only address that is the same for every instance.
  ''' </summary>
  Public Shared ReadOnly DemoServerUri As New Uri("https://demoserver.example/")
End Class
