Imports System.Windows.Media
Imports System.Windows.Media.Imaging

''' <summary>
''' The resources (images, text files) that DorsaVel carries as WPF resources.
''' </summary>
Public Module Recursos

    Private ReadOnly Cache As New Dictionary(Of String, BitmapImage)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' The pack URI of a resource of DorsaVel, given by its path in the project ("/Resources/img/16x16/x.png").
    ''' A full URI is returned as it is.
    ''' </summary>
    Public Function CreateResourceUri(path As String) As Uri
        If path.Contains("://") Then Return New Uri(path, UriKind.Absolute)
        Return New Uri("pack://application:,,,/DorsaVel;component/" & path.TrimStart("/"c), UriKind.Absolute)
    End Function

    ''' <summary>
    ''' The image at the path (frozen, and shared by every caller of the same path).
    ''' </summary>
    Public Function BitmapImage(path As String) As BitmapImage
        SyncLock Cache
            Dim img As BitmapImage = Nothing
            If Not Cache.TryGetValue(path, img) Then
                img = New BitmapImage(CreateResourceUri(path))
                img.Freeze()
                Cache(path) = img
            End If
            Return img
        End SyncLock
    End Function

    ''' <summary>
    ''' The text of a resource file.
    ''' </summary>
    Public Function ReadTextFile(uri As Uri) As String
        Using s = Application.GetResourceStream(uri).Stream, r As New StreamReader(s)
            Return r.ReadToEnd()
        End Using
    End Function

End Module
