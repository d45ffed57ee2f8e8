''' <summary>
''' Session information entry for a downloaded URI, keeping the Uri and a description.
''' </summary>
Public Class UriDownloadedInformation
    Inherits SessionInformationItem
    ReadOnly Property Uri As Uri
    Public Sub New(uri As Uri)
        _Uri = uri
        Me.Description = $"Descarga: {uri.ToString}"
    End Sub
End Class
