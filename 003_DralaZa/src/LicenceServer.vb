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
    ' (mended: IFileLocation has no WriteText; the record is its SDL text as UTF-8 bytes)
    LicenceLocation(licence.LicenceKey).WriteBytes(System.Text.Encoding.UTF8.GetBytes(licence.SydadexSerialize()))
  End Sub

  Public Shared Function GetLicenceInformation(licenceKey As String) As ILicenceInformation
    ' (mended: IReadableFileLocation is declared nowhere; every IFileLocation reads its text)
    Return LicenceLocation(licenceKey).ReadAllText().SydadexDeserialize(Of ILicenceInformation)()
  End Function

End Class
