' Two holders of shared images, each loaded from a resource path through Recursos.BitmapImage.
' Every field in a class is initialized when that class is first accessed, so all users share one
' instance per field. ImagenesEtl covers file states, status marks, actions, server and mail
' icons, and ImagenesArbol covers tree icons for databases, views, columns, packages, tables and
' folders. ImagenesEtl fields are assignable, so code elsewhere can replace an image for every
' later reader. ImagenesArbol fields are ReadOnly.
Imports System.Windows.Media.Imaging
Imports DorsaVel

Namespace Sydadex.Etl
Public Class ImagenesEtl
    ''' <summary>
    ''' Saved-file state icons for unedited, edited and read-only files. The sizes differ, as the
    ''' paths show.
    ''' </summary>
    Public Shared FicheroGuardadoSinEditar As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/disk_blue.png")
    Public Shared FicheroGuardadoEditado As BitmapImage = Recursos.BitmapImage("/Resources/img/16x16/disk_blue_edit.png")
    Public Shared FicheroGuardadoSoloLectura As BitmapImage = Recursos.BitmapImage("/Resources/img/16x16/lock.png")
    Public Shared IcoEntorno As BitmapImage = Recursos.BitmapImage("/Resources/img/16x16/data.png")
    ''' <summary>
    ''' Status and action icons mix 24 and 32 pixel sizes, so callers relying on a fixed size must
    ''' scale them.
    ''' </summary>
    Public Shared IcoError As BitmapImage = Recursos.BitmapImage("/Resources/img/24x24/error.png")
    Public Shared IcoFolderUp As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/folder_up.png")
    Public Shared IcoDelete As BitmapImage = Recursos.BitmapImage("/Resources/img/24x24/delete.png")
    Public Shared Check As BitmapImage = Recursos.BitmapImage("/Resources/img/24x24/check.png")
    Public Shared Warning As BitmapImage = Recursos.BitmapImage("/Resources/img/24x24/warning.png")
    Public Shared IcoDocument As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/document.png")
    Public Shared IcoDocumentOut As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/document_out.png")
    Public Shared IcoPaquete As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/box_tall.png")
    Public Shared IcoPlay As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/media_play.png")
    Public Shared IcoCancel As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/media_stop_red.png")
    Public Shared IcoExit As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/exit.png")
    Public Shared IcoEmailOut As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/mail_out.png")
    Public Shared IcoEmailOk As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/mail_ok.png")
    Public Shared IcoEmailError As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/mail_error.png")
    ''' <summary>
    ''' Declared without an As clause, so the field's type is Object rather than BitmapImage, and
    ''' callers receive an Object.
    ''' </summary>
    Public Shared IcoServer = Recursos.BitmapImage("/Resources/img/32x32/server.png")
    Public Shared IcoServerDocument = Recursos.BitmapImage("/Resources/img/32x32/server_document.png")
    Public Shared IcoServerError As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/server_error.png")
    Public Shared IcoServerFromClient As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/server_from_client.png")
    Public Shared IcoTextCode As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/text_code.png")
    Public Shared IcoWindow As BitmapImage = Recursos.BitmapImage("/Resources/img/32x32/window.png")
    ''' <summary>
    ''' Typed as Object like IcoServer. This is a 16 pixel image, unlike the 24 pixel Warning above.
    ''' </summary>
    Public Shared IcoWarning = Recursos.BitmapImage("/Resources/img/16x16/warning.png")

End Class

Public Class ImagenesArbol
    ''' <summary>
    ''' Every field here lacks an As clause, so each is typed Object.
    ''' </summary>
    Public Shared ReadOnly IcoDatabase = Recursos.BitmapImage("/Resources/img/16x16/data.png")
    Public Shared ReadOnly IcoVista = Recursos.BitmapImage("/Resources/img/16x16/icon_databaseview.gif")
    Public Shared ReadOnly IcoCampoPk = Recursos.BitmapImage("/Resources/img/16x16/icon_databasecolumnpk.png")
    Public Shared ReadOnly IcoCampo = Recursos.BitmapImage("/Resources/img/16x16/icon_databasecolumn.gif")
    Public Shared ReadOnly IcoPackage = Recursos.BitmapImage("/Resources/img/16x16/package.png")
    Public Shared ReadOnly IcoTabla = Recursos.BitmapImage("/Resources/img/16x16/table_sql.png")
    Public Shared ReadOnly IcoFolder = Recursos.BitmapImage("/Resources/img/16x16/folder.png")

End Class
End Namespace
