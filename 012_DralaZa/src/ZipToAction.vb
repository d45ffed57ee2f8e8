' Engine action that compresses one source file into a new zip archive. The source must exist, an
' existing target is deleted, the target's folder is created, and only then is the zip extension
' checked.
Imports System.IO
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class ZipToAction
    Inherits EngineAction

    Public Sub New()
    End Sub

    Public Property Source As FileInfo

    Public Property Target As FileInfo

    Public Overrides Sub Invoke(engine As EngineContext)
        Logger.WriteLine(String.Format(Literals.CompressingParameter, Source.Name))
        Source.VerifyExistence()
        Target.DeleteIfExists()
        Target.Directory.CreateIfNotExists()

        If Not Target.IsZip() Then Throw New SydadexException(Literals.TheFileMustHaveZipExtension)

        Target.CreateZipArchive({Source})
    End Sub
End Class
