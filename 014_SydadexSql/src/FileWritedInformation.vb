''' <summary>
''' Session information entry for a file that was written, keeping its FileInfo and a description.
''' </summary>
Public Class FileWritedInformation
    Inherits SessionInformationItem
    ReadOnly Property File As IO.FileInfo
    Public Sub New(fi As IO.FileInfo)
        _File = fi
        Me.Description = $"Fichero escrito: {fi.ToString}"
    End Sub
End Class
