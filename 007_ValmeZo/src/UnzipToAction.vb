' Extracts a zip archive into a file or directory target, after checking that the source exists,
' has a zip extension and that a target is given.
Imports Sydadex.Sql
Public Class UnzipToAction
    Inherits EngineAction
    Public Property Source As IO.FileInfo
    Public Property Target As IO.FileSystemInfo

    Public Overrides Sub Invoke(engine As EngineContext)
        Logger.WriteLine(Language.Literals.Decompressing)
        Source.VerifyExistence
        If Not Source.IsZip Then Throw New SydadexException(Language.Literals.TheFileMustHaveZipExtension)
        If Target Is Nothing Then Throw New SydadexException(Language.Literals.ItIsNeededSpecifyWhereUnzip)
        ' A file target is deleted and then filled from the archive. Any other target is cast to
        ' DirectoryInfo and unzipped into it.
        If TypeOf Target Is IO.FileInfo Then
            Dim f = CType(Target, IO.FileInfo)
            f.DeleteIfExists
            f.ExtractFromZip(Source)
        Else
            Dim d = CType(Target, IO.DirectoryInfo)
            Source.UnzipInto(d)
        End If
    End Sub

End Class
