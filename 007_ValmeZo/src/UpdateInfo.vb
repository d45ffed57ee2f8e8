' Metadata for one published application update: release name, publication date, location,
' version, release mode, target architecture, expiry date and whether to install immediately. The
' constants give the name of the updates file and a metadata key. Size and MSI download address
' are also kept, but only on this class.
Imports System.ComponentModel
Imports Sydadex.Sql

Public Class UpdateInfo : Implements IUpdateInfo

    '  See https://winsparkle.org/documentation/appcast-format/
    Public Const Filename As String = "UPDATES"
    Public Const ReleaseNameMetadataKey As String = "ReleaseName"

#Disable Warning IDE1006 ' Estilos de nombres
    Property ReleaseName As String  Implements IUpdateInfo.ReleaseName
    Property PublicationDate As Date Implements IUpdateInfo.PublicationDate
    Property UpdatesLocation As String Implements IUpdateInfo.UpdatesLocation
    Property Version As Version Implements IUpdateInfo.Version
    Property ReleaseMode As ReleaseMode Implements IUpdateInfo.ReleaseMode
    ''' <summary>
    ''' Computed on each read from the ReleaseMode enum value, so it follows changes to ReleaseMode;
    ''' it is not part of IUpdateInfo.
    ''' </summary>
    ReadOnly Property ReleaseModeDescription As String
        Get
            Return Me.ReleaseMode.DescriptionAttribute
        End Get
    End Property
    Property Name As String Implements IUpdateInfo.Name
    Property VersionExpirationDate As Date Implements IUpdateInfo.VersionExpirationDate
    Property Architecture As Architectures Implements IUpdateInfo.Architecture
    Property ImmediateUpdate As Boolean Implements IUpdateInfo.ImmediateUpdate
    ''' <summary>
    ''' SizeInMb and MsiDownloadUri have no Implements clause, so code that only holds an
    ''' IUpdateInfo cannot see them.
    ''' </summary>
    Property SizeInMb As Integer
    Property MsiDownloadUri As Uri

End Class
