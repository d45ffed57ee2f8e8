Imports ValmeZo
Imports Sydadex.Sql

Public MustInherit Class LicenceServer
  Implements IStatic
  Friend Shared ReadOnly ServerUri As Uri = New Uri("https://licence-store.example/")
  Private Shared DirectoryLocation As AmazonS3DirectoryLocation = New AmazonS3DirectoryLocation(ServerUri, True)

  Private Shared Function LicenceLocation(licenceKey As String) As IFileLocation
    ' Upload and GetLicenceInformation both find a record only through this name, so changing how
    ' it is derived strands every stored licence.
    Return DirectoryLocation.Combine(licenceKey.MD5)
  End Function

  Public Shared Sub Upload(licence As ILicenceInformation)
    LicenceLocation(licence.LicenceKey).WriteText(licence.SydadexSerialize(), Nothing)
  End Sub

  Public Shared Function GetLicenceInformation(licenceKey As String) As ILicenceInformation
    ' DirectCast throws if the location is not an IReadableFileLocation.
    Return DirectCast(LicenceLocation(licenceKey), IReadableFileLocation).SydadexDeserialize(Of ILicenceInformation)()
  End Function

End Class
