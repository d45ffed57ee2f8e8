' Engine action that extracts a zip archive. It logs, checks that the source exists and has a zip
' extension, and requires a target. A file target is deleted and then extracted from the archive;
' any other target is treated as a directory to unzip into.
Imports System.IO
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class UnzipToAction
    Inherits EngineAction

    Public Sub New()
    End Sub

    Public Property Source As FileInfo

    Public Property Target As FileSystemInfo

    Public Overrides Sub Invoke(engine As EngineContext)
        Logger.WriteLine(Literals.Decompressing)
        Source.VerifyExistence()
        If Not Source.IsZip() Then Throw New SydadexException(Literals.TheFileMustHaveZipExtension)

        If Target Is Nothing Then Throw New SydadexException(Literals.ItIsNeededSpecifyWhereUnzip)

        Dim fi = TryCast(Target, FileInfo)
        If fi IsNot Nothing Then
            fi.DeleteIfExists()
            fi.ExtractFromZip(Source)

            Return
        End If

        Source.UnzipInto(DirectCast(Target, DirectoryInfo))
    End Sub

End Class
