Imports ValmeZo
Imports Sydadex.Sql

''' <summary>A place in an S3 bucket (file or folder): its bucket, key and credentials.</summary>
Public Interface IAmazonS3Location
    Inherits IUseAmazonCredentials
    ''' <summary>
    ''' The bucket, with its name, region and any non-AWS endpoint, that Key is resolved against.
    ''' </summary>
    Property Bucket As AmazonS3Bucket
    ''' <summary>
    ''' Object key or folder prefix inside the bucket, without the bucket name.
    ''' </summary>
    Property Key As String
End Interface

''' <summary>
''' An S3 bucket, on AWS or on another S3-compatible service (UrlService). It is named by
''' s3://bucket/, https://bucket.s3.region.amazonaws.com/, https://s3.region.amazonaws.com/bucket/
''' or, on another service, https://host/bucket/.
''' </summary>
Public Class AmazonS3Bucket
    Implements IAmazonS3Bucket

    Public Property BucketName As String Implements IAmazonS3Bucket.BucketName
    ''' <summary>
    ''' Filled from the host only when the address names a region (see the Uri constructor);
    ''' otherwise left Nothing.
    ''' </summary>
    Public Property Region As String Implements IAmazonS3Bucket.Region
    ''' <summary>Endpoint of an S3-compatible service that is not AWS.</summary>
    Public Property UrlService As String

    Public Sub New()
    End Sub

    Public Sub New(bucketName As String)
        Me.BucketName = bucketName
    End Sub

    ''' <param name="isGenericS3Service">the address is that of an S3-compatible service, not AWS</param>
    Public Sub New(uri As Uri, Optional isGenericS3Service As Boolean = False)
        ' Any host ending in .amazonaws.com is taken as AWS unless the caller forces a generic
        ' service; only non-AWS addresses record an endpoint in UrlService.
        Dim isAws = Not isGenericS3Service AndAlso uri.Host.EndsWith(".amazonaws.com", StringComparison.OrdinalIgnoreCase)
        Dim labels = uri.Host.Split("."c)
        ' Position of the first label that is "s3" or starts with "s3-", or -1 when there is none.
        Dim s3Index = Array.FindIndex(labels, Function(l) l.Equals("s3", StringComparison.OrdinalIgnoreCase) OrElse l.StartsWith("s3-", StringComparison.OrdinalIgnoreCase))
        ' The segments of "/b/k" are "/", "b/" and "k", so skipping the root gives the first path
        ' segment without its slash; an empty path gives Nothing.
        Dim firstSegment = uri.Segments.Skip(1).FirstOrDefault?.Trim("/"c)
        If uri.Scheme.Equals("s3", StringComparison.OrdinalIgnoreCase) Then
            BucketName = uri.Host
            Return
        ElseIf s3Index > 0 Then
            ' Virtual-hosted style: the labels before "s3" are the bucket.
            BucketName = String.Join(".", labels.Take(s3Index))
            If Not isAws Then UrlService = $"{uri.Scheme}://{String.Join(".", labels.Skip(s3Index))}{If(uri.IsDefaultPort, "", ":" & uri.Port)}"
        ElseIf Not String.IsNullOrEmpty(firstSegment) Then
            ' Path style: the first path segment is the bucket.
            BucketName = firstSegment
            If Not isAws Then UrlService = $"{uri.Scheme}://{uri.Authority}"
        Else
            ' A bucket served under its own host name.
            BucketName = uri.Host
            If Not isAws Then UrlService = $"{uri.Scheme}://{uri.Authority}"
        End If
        ' A region is taken only when more than three labels start at the s3 label:
        ' bucket.s3.eu-west-1.amazonaws.com gives eu-west-1, while bucket.s3.amazonaws.com, with
        ' three labels, gives none.
        If s3Index >= 0 AndAlso labels.Length - s3Index > 3 Then Region = labels(s3Index + 1)
    End Sub

    Public ReadOnly Property IsGenericS3Service As Boolean
        Get
            ' An endpoint is recorded only for non-AWS addresses, so its presence marks the bucket
            ' as generic.
            Return Not String.IsNullOrEmpty(UrlService)
        End Get
    End Property

    ''' <summary>Address of the bucket's root that keys are appended to.</summary>
    Public ReadOnly Property FilesUri As String
        Get
            Return If(IsGenericS3Service, $"{UrlService.TrimEnd("/"c)}/{BucketName}/", $"s3://{BucketName}/")
        End Get
    End Property

    ''' <summary>Key prefix of an address inside this bucket (the part after the bucket).</summary>
    Friend Function KeyOf(uri As Uri) As String
        ' The path is unescaped, so a key written with %20 in the address comes back with a space.
        Dim path = Uri.UnescapeDataString(uri.AbsolutePath).TrimStart("/"c)
        ' Path style addresses name the bucket first: it is no part of the key.
        If Not uri.Scheme.Equals("s3", StringComparison.OrdinalIgnoreCase) AndAlso (path = BucketName OrElse path.StartsWith(BucketName & "/")) Then
            path = path.Substring(BucketName.Length).TrimStart("/"c)
        End If
        Return path
    End Function

    Public Function CreateDirectoryLocation(path As String, credentials As AmazonCredentials) As AmazonS3DirectoryLocation
        ' The new location carries these credentials, and its constructor normalises the path into
        ' a folder key.
        Return New AmazonS3DirectoryLocation(Me, path) With {.Credentials = credentials}
    End Function

    Public Function CreateFileLocation(key As String, credentials As AmazonCredentials) As AmazonS3FileLocation
        Return New AmazonS3FileLocation(Me, key) With {.Credentials = credentials}
    End Function

    Public Overrides Function ToString() As String
        Return FilesUri
    End Function

End Class

''' <summary>A folder of a bucket, as set in an action (s3://bucket/path).</summary>
Public Class AmazonS3BucketPath
    Public Property Bucket As AmazonS3Bucket
    Public Property Path As String

    Public Sub New()
    End Sub

    Public Sub New(uri As Uri, Optional isGenericS3Service As Boolean = False)
        ' The bucket is parsed first because KeyOf needs its name to strip it from path-style
        ' addresses.
        Bucket = New AmazonS3Bucket(uri, isGenericS3Service)
        Path = Bucket.KeyOf(uri)
    End Sub

    Public Function DirectoryLocation(Optional credentials As AmazonCredentials = Nothing) As AmazonS3DirectoryLocation
        Return Bucket.CreateDirectoryLocation(Path, credentials)
    End Function
End Class

''' <summary>An object of an S3 bucket.</summary>
<MarkAttribute(CustomProtocols.s3)>
Public Class AmazonS3FileLocation
    Inherits FileLocation
    Implements IAmazonS3Location

    Public Property Bucket As AmazonS3Bucket Implements IAmazonS3Location.Bucket
    Public Property Key As String Implements IAmazonS3Location.Key
    Public Property Credentials As AmazonCredentials Implements IUseAmazonCredentials.Credentials

    Public Sub New(bucket As AmazonS3Bucket, key As String)
        MyBase.New()
        ExtensionesDeAmazonS3Location.Initialize(Me, bucket, key)
    End Sub

    Public Sub New(uri As Uri)
        ' Key is passed as Nothing and assigned afterwards, because KeyOf needs the bucket that
        ' the chained constructor receives.
        Me.New(New AmazonS3Bucket(uri), Nothing)
        Me.Key = Bucket.KeyOf(uri)
    End Sub

    Public Sub New(path As String)
        ' The string must be an absolute address; New Uri throws UriFormatException otherwise.
        Me.New(New Uri(path))
    End Sub

    Public ReadOnly Property BucketName As String
        Get
            Return Bucket.BucketName
        End Get
    End Property

    ''' <summary>Key of the object (its path in the bucket).</summary>
    Public ReadOnly Property Path As String
        Get
            Return Key
        End Get
    End Property

    Public Overrides ReadOnly Property FileName As String
        Get
            ' The last segment of the key: a/b/c.txt gives c.txt, a key without slashes is its own
            ' name, and a key ending in "/" gives an empty name.
            Return Key.Split("/"c).Last
        End Get
    End Property

    Public Overrides ReadOnly Property Localizator As String
        Get
            Return ExtensionesDeAmazonS3Location.GetLocalizator(Me)
        End Get
    End Property

    ''' <summary>
    ''' Objects are treated as writable, so UpdateReadOnlyState below has nothing to refresh.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly As Boolean = False

    Public Overrides Sub WriteStream(stream As IO.Stream)
        ' Uploads without an ACL, and WriteObject leaves the given stream open for the caller.
        ExtensionesDeAmazonS3Location.CreateS3Client(Me).WriteObject(Bucket.BucketName, Key, stream)
    End Sub

    Public Overrides Function ReadStream() As IO.Stream
        ' Returns the whole object in a MemoryStream positioned at its start.
        Return ExtensionesDeAmazonS3Location.CreateS3Client(Me).ReadObject(Bucket.BucketName, Key)
    End Function

    Public Overrides Sub UpdateReadOnlyState()
    End Sub

    Public Overrides Function Exists() As Boolean
        Return ExtensionesDeAmazonS3Location.CheckExists(Me)
    End Function

    Public Overrides Sub Delete()
        ExtensionesDeAmazonS3Location.DeleteLocation(Me)
    End Sub

    Public Overrides Function ParentDirectory() As IDirectoryLocation
        ' When the helper finds no parent, the bucket root with the same credentials is returned,
        ' so this method does not give Nothing.
        Return If(ExtensionesDeAmazonS3Location.GetParentDirectory(Me), New AmazonS3DirectoryLocation(Bucket, "") With {.Credentials = Credentials})
    End Function

End Class

''' <summary>A folder (key prefix) of an S3 bucket.</summary>
<MarkAttribute(CustomProtocols.s3)>
Public Class AmazonS3DirectoryLocation
    Implements IDirectoryLocation, IAmazonS3Location, IAmazonS3DirectoryLocation

    Public Property Bucket As AmazonS3Bucket Implements IAmazonS3Location.Bucket
    ''' <summary>Key prefix of the folder: empty at the root, else ending in "/".</summary>
    Public Property Key As String Implements IAmazonS3Location.Key
    Public Property Credentials As AmazonCredentials Implements IUseAmazonCredentials.Credentials

    Public Sub New(bucket As AmazonS3Bucket)
        ' An empty key marks the bucket root (see IsRoot).
        Me.New(bucket, "")
    End Sub

    Public Sub New(bucket As AmazonS3Bucket, path As String)
        Me.Initialize(bucket, path)
        ' Keys use forward slashes, and a trailing slash on a non-empty key keeps prefix listings
        ' inside the folder: logs\app becomes logs/app/ and so does not also match
        ' logs/application.
        Key = Key.Replace("\"c, "/"c)
        If Key <> "" AndAlso Not Key.EndsWith("/") Then Key &= "/"
    End Sub

    ''' <summary>Also the constructor Type.Create(uri) finds (SessionBucket's location): one Uri argument.</summary>
    Public Sub New(uri As Uri)
        ' False lets the host decide: .amazonaws.com addresses count as AWS, and others record an
        ' endpoint.
        Me.New(uri, False)
    End Sub

    Public Sub New(uri As Uri, isGenericS3Service As Boolean)
        ' Parsing goes through AmazonS3BucketPath so that the bucket and the key come from one
        ' parse of the address.
        Me.New(New AmazonS3BucketPath(uri, isGenericS3Service))
    End Sub

    Private Sub New(path As AmazonS3BucketPath)
        Me.New(path.Bucket, path.Path)
    End Sub

    Public Sub New(path As String)
        Me.New(New Uri(path))
    End Sub

    Public ReadOnly Property DirectoryName As String Implements IDirectoryLocation.DirectoryName
        Get
            ' Example: key a/b/ gives b, and the root shows the bucket name.
            Return If(IsRoot, Bucket.BucketName, Key.TrimEnd("/"c).Split("/"c).Last)
        End Get
    End Property

    Public ReadOnly Property Localizator As String Implements ILocation.Localizator
        Get
            Return Me.GetLocalizator
        End Get
    End Property

    ''' <summary>Web address of the folder (https), as the bucket serves it.</summary>
    Public ReadOnly Property AbsoluteUri As Uri
        Get
            ' AWS buckets use the virtual-hosted https form without a region; generic services put
            ' the bucket after the endpoint.
            Dim base = If(Bucket.IsGenericS3Service, $"{Bucket.UrlService.TrimEnd("/"c)}/{Bucket.BucketName}/", $"https://{Bucket.BucketName}.s3.amazonaws.com/")
            ' Each key segment is escaped on its own so slashes stay separators: key my docs/
            ' becomes my%20docs/.
            Return New Uri(base & String.Join("/", Key.Split("/"c).Select(AddressOf Uri.EscapeDataString)))
        End Get
    End Property

    Public ReadOnly Property IsRoot As Boolean
        Get
            Return Key = ""
        End Get
    End Property

    ''' <summary>S3 has no folders of its own: a folder exists while it holds objects.</summary>
    Public Sub Create() Implements IDirectoryLocation.Create
    End Sub

    Public Sub Delete() Implements ILocation.Delete
        Dim s3 = Me.CreateS3Client
        ' Delimiter Nothing lists every key below the prefix, nested ones included; objects are
        ' then deleted with one request each, and an empty folder needs nothing beyond the
        ' listing.
        For Each objectKey In s3.ListKeys(Bucket.BucketName, Key, Nothing)
            s3.DeleteObject(Bucket.BucketName, objectKey)
        Next
    End Sub

    Public Function Exists() As Boolean Implements ILocation.Exists
        Dim s3 = Me.CreateS3Client
        ' For the root, the bucket must appear among the buckets the credentials can list.
        If IsRoot Then Return s3.ListBuckets.Any(Function(b) b.BucketName = Bucket.BucketName)
        ' The first listing sees only keys directly in the folder, since no prefix list is passed;
        ' a folder that holds only subfolders is found by the second, full listing.
        Return s3.ListKeys(Bucket.BucketName, Key, "/").Any OrElse s3.ListKeys(Bucket.BucketName, Key, Nothing).Any
    End Function

    Public Function ParentDirectory() As IDirectoryLocation Implements ILocation.ParentDirectory
        ' The root has no parent; any other folder asks the GetParentDirectory helper.
        If IsRoot Then Return Nothing
        Return Me.GetParentDirectory
    End Function

    Public Function CombineFile(filePath As String) As FileLocation Implements IDirectoryLocation.CombineFile
        ' Key already ends in "/" or is empty, so the relative path is appended after trimming its
        ' leading slash: key a/ with \b\c.txt gives a/b/c.txt.
        Return New AmazonS3FileLocation(Bucket, Key & filePath.Replace("\"c, "/"c).TrimStart("/"c)) With {.Credentials = Credentials}
    End Function

    Public Function CombineDirectory(directoryPath As String) As IDirectoryLocation Implements IDirectoryLocation.CombineDirectory
        ' Same join as CombineFile; the new location's constructor adds the trailing slash.
        Return New AmazonS3DirectoryLocation(Bucket, Key & directoryPath.Replace("\"c, "/"c).TrimStart("/"c)) With {.Credentials = Credentials}
    End Function

    Public Function GetFiles(pattern As String, mode As IO.SearchOption) As IEnumerable(Of FileLocation) Implements IDirectoryLocation.GetFiles
        ' TopDirectoryOnly lists with "/" as delimiter to stay at this level; any other mode lists
        ' every key below the prefix.
        Dim delimiter = If(mode = IO.SearchOption.TopDirectoryOnly, "/", Nothing)
        ' A Nothing pattern matches every name.
        Dim regex = WildcardRegex(If(pattern, "*"))
        ' Keys ending in "/" are folder markers and are skipped; the pattern is matched against
        ' the last key segment only.
        Return Me.CreateS3Client.ListKeys(Bucket.BucketName, Key, delimiter).
            Where(Function(k) Not k.EndsWith("/") AndAlso regex.IsMatch(k.Split("/"c).Last)).
            Select(Function(k) CType(New AmazonS3FileLocation(Bucket, k) With {.Credentials = Credentials}, FileLocation)).ToList
    End Function

    Public Function GetDirectories() As IEnumerable(Of IDirectoryLocation) Implements IDirectoryLocation.GetDirectories
        Dim prefixes As New List(Of String)
        ' The returned keys are discarded; only the sub-prefixes collected in prefixes are used,
        ' each a full key such as a/b/.
        Me.CreateS3Client.ListKeys(Bucket.BucketName, Key, "/", prefixes)
        Return prefixes.Select(Function(p) CType(New AmazonS3DirectoryLocation(Bucket, p) With {.Credentials = Credentials}, IDirectoryLocation)).ToList
    End Function

    ''' <summary>Paths of every object below the folder, relative to it.</summary>
    Public Function GetAllPaths() As IEnumerable(Of String) Implements IDirectoryLocation.GetAllPaths
        ' Example: key a/ and object a/b/c.txt give b/c.txt, and an object named exactly a/ gives
        ' an empty path.
        Return Me.CreateS3Client.ListKeys(Bucket.BucketName, Key, Nothing).Select(Function(k) k.Substring(Key.Length)).ToList
    End Function

    Private Shared Function WildcardRegex(pattern As String) As Text.RegularExpressions.Regex
        ' Regex.Escape turns * and ? into \* and \?, which are then widened: *.txt becomes
        ' ^.*\.txt$, and it matches Report.TXT because the match ignores case.
        Dim expr = "^" & Text.RegularExpressions.Regex.Escape(pattern).Replace("\*", ".*").Replace("\?", ".") & "$"
        Return New Text.RegularExpressions.Regex(expr, Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

End Class
