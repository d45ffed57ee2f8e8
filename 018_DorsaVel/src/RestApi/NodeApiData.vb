' A tree node that wraps one ApiData and shows its Name with a blue icon when IsDimension is set
' and a red one otherwise. Double-click runs EditCommand, which opens PanelApiData with the node's
' catalog and refreshes text and icon only when the panel returns True.
Imports ValmeZo.Language
Imports DralaZa
Imports System.Windows

Namespace RestApi
Public Class NodeApiData
Inherits Nodo
Implements INodeReorganizable(Of ApiData)

    Private ReadOnly _ApiData As ApiData
    Protected ReadOnly Catalog As Common.ICommonCatalog
    ''' <summary>
    ''' The lambda defers the call, so the overridable Edit runs on the actual node type, such as
    ''' NodeApiDataDirectory.
    ''' </summary>
    Protected ReadOnly EditCommand As New Comando(Literals.Edit, Sub() Edit(), Nothing)

    Public ReadOnly Property Item As ApiData Implements INodeReorganizable(Of ApiData).Item
        Get
            Return _ApiData
        End Get
    End Property

    Public Sub New(data As ApiData, cat As Common.ICommonCatalog)
        _ApiData = data
        Catalog = cat

        RefreshView()

        ComandoDobleClick = EditCommand
    End Sub

    Protected Overridable Sub RefreshView()
        Texto = Item.Name
        If Item.IsDimension Then
            Icono = Recursos.BitmapImage("/Resources/img/16x16/bullet_ball_blue.png")
        Else
            Icono = Recursos.BitmapImage("/Resources/img/16x16/bullet_ball_red.png")
        End If
    End Sub

    Protected Overridable Sub Edit()
        If PanelApiData.Show(Item, Catalog) Then RefreshView()

    End Sub

End Class
End Namespace
