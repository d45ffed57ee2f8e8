Imports Amazon
Imports Amazon.Runtime

Public Module ExtensionesDeAws

    ''' <summary>The S3 bucket of the company configuration (BucketName), a new handle on every call.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function AmazonBucket(config As ValmeZo.CompanyDeployConfiguration) As AmazonS3Bucket
        Return New AmazonS3Bucket(config.BucketName)
    End Function

    ''' <summary>
    ''' Region of an AWS address (https://service.region.amazonaws.com/...); for another host, the
    ''' region of the AWS settings (us-east-1 when there is none).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function AmazonRegionEndpoint(uri As Uri) As RegionEndpoint
        Dim labels = uri.Host.Split("."c)
        If uri.Host.EndsWith(".amazonaws.com", StringComparison.OrdinalIgnoreCase) AndAlso labels.Length >= 4 Then
            Return RegionEndpoint.GetBySystemName(labels(labels.Length - 3))
        End If
        Return If(FallbackRegionFactory.GetRegionEndpoint(), RegionEndpoint.USEast1)
    End Function

    ''' <summary>The text without the characters an SQS message can't hold (outside #x9 #xA #xD #x20-#xD7FF #xE000-#xFFFD and pairs).</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function RemoveInvalidSQS(text As String) As String
        If text Is Nothing Then Return Nothing
        Dim sb As New Text.StringBuilder(text.Length)
        For i = 0 To text.Length - 1
            Dim c = text(i)
            If Char.IsHighSurrogate(c) AndAlso i + 1 < text.Length AndAlso Char.IsLowSurrogate(text(i + 1)) Then
                sb.Append(c).Append(text(i + 1))
                i += 1
            ElseIf c = ChrW(9) OrElse c = ChrW(10) OrElse c = ChrW(13) OrElse (c >= ChrW(&H20) AndAlso c <= ChrW(&HD7FF)) OrElse (c >= ChrW(&HE000) AndAlso c <= ChrW(&HFFFD)) Then
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>An S3 key under this folder key: "a/b" and "c.txt" give "a/b/c.txt" (SyncS3Action).</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Combine(folderKey As String, key As String) As String
        If String.IsNullOrEmpty(folderKey) Then Return key
        Return folderKey.TrimEnd("/"c) & "/" & key.TrimStart("/"c)
    End Function

End Module

Public Module ExtensionesDeLibGit2Sharp

    ''' <summary>Entries of a tree of one kind (blobs or trees), of this level or of every level below.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function GetEntries(tree As LibGit2Sharp.Tree, kind As LibGit2Sharp.TreeEntryTargetType, mode As IO.SearchOption) As IEnumerable(Of LibGit2Sharp.TreeEntry)
        For Each entry In tree
            If entry.TargetType = kind Then Yield entry
            If mode = IO.SearchOption.AllDirectories AndAlso entry.TargetType = LibGit2Sharp.TreeEntryTargetType.Tree Then
                For Each child In DirectCast(entry.Target, LibGit2Sharp.Tree).GetEntries(kind, mode)
                    Yield child
                Next
            End If
        Next
    End Function

End Module

Public Module ExtensionesDeStringFormat

    ''' <summary>String.Format with the text as the format.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FormatWith(format As String, ParamArray args As Object()) As String
        Return String.Format(format, args)
    End Function

End Module
