Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

''' <summary>
''' The product's names and versions in the updates bucket (UpdatesBucket, Squirrel).
''' </summary>
Public Module ExtensionesDeSydadexProducts

    ''' <summary>
    ''' The product's folder name under updates/ (the member name, as UpdatesWeb names releases);
    ''' UpdatesBucket.UpdatesLocation adds "32" for x86.
    ''' </summary>
    <Extension> Public Function ProductReleaseName(p As SydadexProducts) As String
        Return p.ToString
    End Function

    ''' <summary>
    ''' The newest version published for the product and architecture, read from its RELEASES file;
    ''' Nothing when it can't be read.
    ''' </summary>
    <Extension> Public Function TryLastVersionForSquirrel(p As SydadexProducts, arch As Architectures) As UpdateInfo
        Dim location = UpdatesBucket.UpdatesLocation(p, arch)
        Dim version = UpdatesBucket.TryGetLastVersion(location)
        If version Is Nothing Then Return Nothing
        Return New UpdateInfo With {.Name = p.ToString, .ReleaseName = p.ProductReleaseName, .Version = version,
                                    .UpdatesLocation = location.ToString, .Architecture = arch, .ReleaseMode = ReleaseMode.Squirrel}
    End Function

End Module
