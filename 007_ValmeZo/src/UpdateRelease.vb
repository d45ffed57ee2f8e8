Imports System.IO
Imports Sydadex.Sql

  ''' <summary>
  ''' Clase que representa una actualización dentro de un <see cref="SydadexProducts"/> y un cubo público.
  ''' </summary>
Public Class UpdateRelease
    Private Shared Dic As New Dictionary(Of String, IEnumerable(Of ReleaseLog))
    ''' <summary>
    ''' Producto de la actualización.
    ''' </summary>
    Public Property Product As SydadexProducts
    ''' <summary>
    ''' Arquitectura de la actualización.
    ''' </summary>
    Public ReadOnly Property Architecture As Architectures
    ''' <summary>
    ''' Hash de la actualización.
    ''' </summary>
    Public ReadOnly Property Hash As String
    ''' <summary>
    ''' Nombre de la actualización.
    ''' </summary>
    Public Property Name As String
    ''' <summary>
    ''' Longitud del fichero.
    ''' </summary>
    Public Property Length As Long?
    Public ReadOnly Property UpdateType As UpdatesType
    ''' <summary>
    ''' Versión de la actualización.
    ''' </summary>
    Public Property Version As Version
    ''' <summary>
    ''' Uri de la carpeta de actualizaciones en la que se ubica la actualización.
    ''' </summary>
    Public ReadOnly Property UpdatesUri As Uri
    Public Property Uri As Uri
    Public Property IsDelta As Boolean
    Public Property ReleaseLine As String

    Public Sub New(ByVal directoryUri As Uri, ByVal line As String)
      Me.ReleaseLine = line
      Me._UpdatesUri = directoryUri
      Dim split() As String = line.Split(" ")
      If split.Count = 3 Then
        Me._Hash = split(0)
        Me.Name = split(1)
        Me.IsDelta = Me.Name.Contains("-delta")
        Me.Length = split(2).ToInt
        Me._UpdateType = Name.Split("-").Last.Split(".").First.ToEnum(Of UpdatesType)
        Me.Version = New Version(Name.Split("-").ElementAt(1))
        Me.Uri = directoryUri.CombineUrl(Name)
        Return
      End If
      Throw New SydadexException(String.Format(Language.Literals.IncorrectVersionFormatColonParameter, line))
    End Sub

    Public Sub New(ByVal product As SydadexProducts, ByVal releasesUri As Uri, ByVal line As String, ByVal arch As Architectures)
      Me.New(releasesUri.DirectoryUri, line)
      Me.Product = product
      Me._Architecture = arch
    End Sub

    ''' <summary>
    ''' Devuelve un <see cref="FileInfo"/> apuntando al fichero de actualización descargado.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Download() As FileInfo
      Dim dir = TempDirectory.CombineDirectory("Update Downloads")
      dir.CreateIfNotExists
      Dim file = dir.Combine(Me.Name)
      If Not file.Exists OrElse Not file.Length = Me.Length OrElse Not Sydadex.Sql.ExtensionesDeFileInfo.Md5Hash(file) = Hash Then Me.Uri.DownloadTo(file, ExtensionesDeInteger.MinutesToTimeSpan(1))
      Return file
    End Function

    Private Function ReleaseLogs() As IEnumerable(Of ReleaseLog)
      Dim url As Uri = UpdatesUri.CombineUrl("log.txt")
      Return Dic.GetOrAdd(url.ToString, Function() url.TrySydadexDeserialize(Of IEnumerable(Of ReleaseLog)).EmptyIfNull)
    End Function

    Public Function ReleaseLog() As ReleaseLog
      Dim enu = ReleaseLogs.Where(Function(r) r.Version.IsEqualVersion(Me.Version))
      If enu.FirstOrDefault Is Nothing Then Dic.Clear()
      Return enu.FirstOrDefault
    End Function

    Public ReadOnly Property [Date]() As Date?
      Get
        Return ReleaseLog()?.EndTime
      End Get
    End Property

    Public ReadOnly Property FullDescription As String
      Get
        Dim Product As String = Uri.DirectoryUri.ToString.Split("/").AllButLast.Last
        Dim text As String
        Dim product0 = Product.TrimFinal("32").TrimFinal("MSI")
        Dim crProduct = product0.ToEnum(Of SydadexProducts)
        Dim prodName = If(crProduct = SydadexProducts.None, product0.UndoCamelCase, crProduct.DescriptionAttribute)
        If Product.EndsWith("32") Then
          text = String.Format("{0} (x86)", prodName)
        ElseIf Product.EndsWith("MSI") Then
          text = String.Format("{0} (MSI)", prodName)
        ElseIf crProduct = SydadexProducts.SydadexReporting Then
          text = String.Format("{0} (beta)", prodName)
        ElseIf product0 = "Sydadex" Then
          text = "Sydadex Console (Nuget)"
        Else
          text = prodName
        End If
        Return text
      End Get
    End Property


  End Class

  Public Enum UpdatesType
    None = 0
    <Description("full")> Full = 1
    <Description("delta")> Delta = 2
  End Enum
