' Pairs a FileLocation with a local working copy placed in a newly created temporary directory.
' Pull copies the location into that file, Push copies the file back, and DeleteFile removes the
' temporary directory. Setting Location drops the cached file, so the next access to File creates
' a fresh directory.
Imports System.IO
Imports Sydadex.Sql

Public Class ExternalResource
    Implements IExternalResource

    Public Property Location As FileLocation Implements IExternalResource.Location
        Get
            Return _Location
        End Get
        Set
            _Location = Value
            _File = Nothing
        End Set
    End Property

    Private _Location As FileLocation

    Public ReadOnly Property File As FileInfo
        Get
            ' Pull and Push both need Location to be set, because File stays Nothing until it is.
            If _File Is Nothing AndAlso Location IsNot Nothing Then
                Dim nv = TempDirectory.CreateTempDirectory
                _File = nv.Combine(Location.FileName)
            End If
            Return _File
        End Get
    End Property

    Private _File As FileInfo

    Public Sub Pull()
        File.Directory.CreateIfNotExists
        Location.CopyToFile(File)
        File.Refresh()
    End Sub

    Public Sub Push()
        File.ToFileLocation.CopyToFile(Location)
    End Sub

    Public Sub DeleteFile()
        ' Does nothing if File was never read, since no temporary directory exists yet.
        If _File IsNot Nothing Then
            _File.Directory.DeleteIfExists(Nothing)
        End If
    End Sub

End Class
