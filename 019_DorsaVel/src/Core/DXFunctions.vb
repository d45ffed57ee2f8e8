Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports DevExpress.Xpf.Bars

''' <summary>
''' Helpers between the own types and the DevExpress controls: commands as bar items and menus, and
''' the images of the DevExpress image library.
''' </summary>
Public Module DXFunctions

    Private Const DevExpressImagesAssembly = "DevExpress.Images.v26.1"

    ''' <summary>
    ''' An image of the DevExpress image library, by its folder and file name ("chart", "Bar_16x16.png").
    ''' </summary>
    Public Function CargarImagenDevExpress(carpeta As String, archivo As String) As ImageSource
        Return Recursos.BitmapImage($"pack://application:,,,/{DevExpressImagesAssembly};component/Images/{carpeta}/{archivo}")
    End Function

    ''' <summary>
    ''' The same image in grey (for the items that are off).
    ''' </summary>
    Public Function LoadGreyScaleDxImage(carpeta As String, archivo As String) As ImageSource
        Dim grey As New FormatConvertedBitmap(CargarImagenDevExpress(carpeta, archivo), PixelFormats.Gray8, Nothing, 0)
        grey.Freeze()
        Return grey
    End Function

    ''' <summary>
    ''' The bar item of a command: a sub-menu when it has sub-commands, a button otherwise.
    ''' </summary>
    Public Function CrearBarItem(cmd As Comando) As BarItem
        Dim item As BarItem
        If cmd.SubComandos IsNot Nothing Then
            Dim sub1 As New BarSubItem
            For Each c In cmd.SubComandos
                sub1.Items.Add(CrearBarItem(c))
            Next
            item = sub1
        Else
            item = New BarButtonItem With {.Command = cmd}
        End If
        item.Content = cmd.Name
        item.Glyph = cmd.Icono
        If cmd.BindVisibility AndAlso Not cmd.IsVisible Then item.Visibility = Visibility.Collapsed
        Return item
    End Function

    Public Function CreateBarItems(comandos As IEnumerable(Of Comando)) As IEnumerable(Of BarItem)
        Return comandos.Where(Function(c) c IsNot Nothing).Select(Function(c) CrearBarItem(c)).ToList()
    End Function

    ''' <summary>
    ''' The bar items of the commands; with separators, each Nothing entry becomes a separator.
    ''' </summary>
    Public Function CreateBarItems(comandos As IEnumerable(Of Comando), separators As Boolean) As IEnumerable(Of BarItem)
        If Not separators Then Return CreateBarItems(comandos)
        Return comandos.EmptyIfNull.Select(Function(c) If(c Is Nothing, CType(New BarItemSeparator, BarItem), CrearBarItem(c))).ToList()
    End Function

    ''' <summary>
    ''' A context menu with the commands.
    ''' </summary>
    Public Function CrearPopUpMenu(comandos As IEnumerable(Of Comando)) As PopupMenu
        Dim menu As New PopupMenu
        For Each i In CreateBarItems(comandos)
            menu.Items.Add(i)
        Next
        Return menu
    End Function

End Module
