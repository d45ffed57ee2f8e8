Imports Sydadex.Sql

  ''' <summary>
  ''' Clase que representa el bucket <see cref="Uri"/> en el que se guardan las actualizaciones.
  ''' </summary>
Public MustInherit Class UpdatesBucket
    Implements Sydadex.Sql.IStatic
    ''' <summary>
    ''' Constructor protegido para que no se pueda instanciar inadvertidamente.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Ubicación de todas las actualizaciones.
    ''' </summary>
    Public Shared ReadOnly Uri As Uri = New Uri("http://downloads.example/")

    Public Shared Function [TryGetLastVersion](ByVal name As String) As Version
      Return [TryGetLastVersion](Uri.CombineUrl(String.Format("updates/{0}/", name)))
    End Function

    Public Shared Function [TryGetLastVersion](ByVal updateUrl As Uri) As Version
      Try
        Dim lines = updateUrl.ToNugetUrl.SquirrelReleaseUrl.DownloadString.Lineas
        Return lines.Where(Function(lin) lin.Contains("-full")).Last.Split(" ").ElementAt(1).Split("-").ElementAt(1).TryToVersion
      Catch ex As Exception
        Return Nothing
      End Try
    End Function

    Public Shared Function Releases(ByVal p As SydadexProducts, ByVal arch As Architectures) As IEnumerable(Of UpdateRelease)
      Dim releasesUri = UpdatesBucket.ReleasesUrl(p, arch)
      Return releasesUri.DownloadString.Lineas.Select(Function(line) New UpdateRelease(p, releasesUri, line, arch))
    End Function

    Public Shared Function UpdatesLocation(ByVal p As SydadexProducts, ByVal arch As Architectures) As Uri
      Dim name = p.ProductReleaseName
      If arch = Architectures.x86 Then name &= 32
      Return Uri.CombineUrl(String.Format("updates/{0}/", name))
    End Function

    Public Shared Function [ReleasesUrl](ByVal p As SydadexProducts, ByVal arch As Architectures) As Uri
      Return UpdatesLocation(p, arch).ToNugetUrl.SquirrelReleaseUrl
    End Function

  End Class
