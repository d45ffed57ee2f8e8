' Maps a file's extension to a 16x16 icon from the app's resources. SQL scripts and jobs each get
' their own icon, CSV and Excel files share a table icon, and any other extension gets a generic
' document.
Imports System.Windows.Media
Imports ValmeZo
Imports DorsaVel

Namespace Sydadex.Etl.View
''' <summary>
''' The icon of a file in the project's trees, by its extension.
''' </summary>
Friend Module ExtensionesDeFileIcon

    <Runtime.CompilerServices.Extension>
    Public Function Icono(file As IO.FileInfo) As ImageSource
        Select Case file.FileExtension
            Case FileExtensions.sql
                Return Recursos.BitmapImage("/Resources/img/16x16/text_code_colored.png")
            Case FileExtensions.job
                Return Recursos.BitmapImage("/Resources/img/16x16/gear.png")
            Case FileExtensions.csv, FileExtensions.xlsx
                Return Recursos.BitmapImage("/Resources/img/16x16/table_sql.png")
            ' Unknown extensions land here, so every file gets some icon.
            Case Else
                Return Recursos.BitmapImage("/Resources/img/16x16/document.png")
        End Select
    End Function

End Module
End Namespace
