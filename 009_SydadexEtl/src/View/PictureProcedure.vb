Imports System.Windows.Controls
Imports DorsaVel

Namespace Sydadex.Etl.View
''' <summary>
''' The picture of a procedure (a column that references another table's column, in the "uses in catalogs" panel).
''' </summary>
Public Class PictureProcedure
    Inherits Image

    Public Sub New()
        Source = Recursos.BitmapImage("/Resources/img/16x16/document_gear.png")
    End Sub

End Class

''' <summary>
''' The icon of a function (a column computed by a function, in the "uses in catalogs" panel).
''' </summary>
Public Class IconoFuncion
    Inherits Image

    Public Sub New()
        Source = Recursos.BitmapImage("/Resources/img/16x16/function.png")
    End Sub

End Class
End Namespace
