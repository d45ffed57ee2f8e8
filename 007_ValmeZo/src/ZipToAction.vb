' Compresses one source file into a new zip archive, replacing any existing target and creating
' its folder.
Imports Sydadex.Sql
Public Class ZipToAction
    Inherits EngineAction

    Public Property Source As IO.FileInfo
    Public Property Target As IO.FileInfo

    Public Overrides Sub Invoke(engine As EngineContext)
        Logger.WriteLine(String.Format(Language.Literals.CompressingParameter, Source.Name))
        Source.VerifyExistence()
        Target.DeleteIfExists
        Target.Directory.CreateIfNotExists()
        ' This extension check runs only after the old target has been deleted and its folder
        ' created.
        If Not Target.IsZip Then Throw New SydadexException(Language.Literals.TheFileMustHaveZipExtension)
        Target.CreateZipArchive({Source})
    End Sub
End Class
