' A generic list-editing dialog takes a starting list and caller callbacks: one to create an item,
' one to edit an item (returning a replacement or Nothing), and an optional one for display text.
' Its buttons, double-click and selection events feed Crear and Editar, which change an
' ObservableCollection bound to a ListBox, so the view follows every change. ShowResult shows the
' window and hands back a list of the items only when accepted. The manager classes below wrap it
' for named connections, network credentials and named directories, and the smaller classes open a
' generic object editor on one settings object.
Imports System.Collections.ObjectModel
Imports System.Windows.Controls

Namespace Paneles

    ''' <summary>
    ''' A dialog that edits a list: the items, and buttons to add, edit and delete them. The caller
    ''' says how an item is created, edited (a new item or Nothing) and shown.
    ''' </summary>
    Public Class PanelListManager(Of T)
        Inherits PanelBase

        ''' <summary>
        ''' Lista is the only view of Items; its selection decides what edit and delete act on.
        ''' </summary>
        Private ReadOnly Lista As New ListBox
        Public ReadOnly Property Items As ObservableCollection(Of T)

        Public Sub New(titulo As String, items As IEnumerable(Of T), creacion As Func(Of T), edicion As Func(Of T, T), Optional texto As Func(Of T, String) = Nothing)
            MyBase.New(titulo)
            ' EmptyIfNull lets a Nothing list open an empty dialog; the items are copied into a
            ' new collection, so adding or removing never changes the caller's enumerable.
            Me.Items = New ObservableCollection(Of T)(items.EmptyIfNull)
            Dim botones As New StackPanel With {.Orientation = Orientation.Horizontal, .Margin = New Thickness(0, 0, 0, 4)}
            Dim nuevo As New Button With {.Content = Literals._New, .Margin = New Thickness(2), .Command = New Comando(Sub() Crear(creacion))}
            ' Edit and delete are enabled only while something is selected; their CanExecute
            ' checks are re-queried from SelectionChanged below.
            Dim editarBtn As New Button With {.Content = Literals.Edit, .Margin = New Thickness(2), .Command = New Comando(Sub() Editar(edicion), Function() Lista.SelectedItem IsNot Nothing)}
            ' Remove finds the item by equality, so when equal items are listed the first match is
            ' the one removed.
            Dim borrar As New Button With {.Content = Literals.Delete, .Margin = New Thickness(2), .Command = New Comando(Sub() Me.Items.Remove(CType(Lista.SelectedItem, T)), Function() Lista.SelectedItem IsNot Nothing)}
            botones.Children.Add(nuevo)
            botones.Children.Add(editarBtn)
            botones.Children.Add(borrar)
            ' The commands cannot observe Lista.SelectedItem themselves, so each selection change
            ' tells them to re-evaluate CanExecute.
            AddHandler Lista.SelectionChanged, Sub()
                                                   DirectCast(editarBtn.Command, Comando).RaiseCanExecuteChanged()
                                                   DirectCast(borrar.Command, Comando).RaiseCanExecuteChanged()
                                               End Sub
            ' Double-click takes the same edit path; with nothing selected Editar returns at once.
            AddHandler Lista.MouseDoubleClick, Sub() Editar(edicion)
            Lista.ItemsSource = Me.Items
            ' Without texto the ListBox falls back to its default rendering of each item.
            If texto IsNot Nothing Then
                ' The template is built in code: a TextBlock whose Text binds to the item itself
                ' (no path) through FuncConverter, which calls texto.
                Lista.ItemTemplate = New DataTemplate With {.VisualTree = New FrameworkElementFactory(GetType(TextBlock))}
                Lista.ItemTemplate.VisualTree.SetValue(TextBlock.TextProperty, New Data.Binding With {.Converter = New FuncConverter(Function(o) texto(CType(o, T)))})
            End If
            Dim root As New DockPanel With {.Margin = New Thickness(6)}
            ' Docking the buttons on top and adding Lista last lets the list fill the remaining
            ' space.
            DockPanel.SetDock(botones, Dock.Top)
            root.Children.Add(botones)
            root.Children.Add(Lista)
            Content = root
            StartSize = New Size(450, 400)
            AcceptIconVisible = False
        End Sub

        ''' <summary>
        ''' A Nothing from creacion means the user cancelled; otherwise the item is appended and
        ''' selected, which also enables edit and delete.
        ''' </summary>
        Private Sub Crear(creacion As Func(Of T))
            Dim i = creacion()
            If i Is Nothing Then Return
            Items.Add(i)
            Lista.SelectedItem = i
        End Sub

        ''' <summary>
        ''' Works by index so the replacement lands in the same slot: with index 2 selected and
        ''' edicion returning r, Items(2) becomes r; a Nothing result leaves the item as it was.
        ''' </summary>
        Private Sub Editar(edicion As Func(Of T, T))
            Dim i = Lista.SelectedIndex
            If i < 0 Then Return
            Dim r = edicion(Items(i))
            If r IsNot Nothing Then Items(i) = r
        End Sub

        ''' <summary>
        ''' The list as it was left, when the dialog was accepted.
        ''' </summary>
        Public Function ShowResult() As PanelResult(Of IEnumerable(Of T))
            ' When MostrarVentana returns False the result is Cancelled whatever was edited;
            ' otherwise Items is snapshotted into a list.
            If VentanaBase.MostrarVentana(Me) Then Return New PanelResult(Of IEnumerable(Of T))(Items.ToList, True)
            Return PanelResult(Of IEnumerable(Of T)).Cancelled
        End Function

        ''' <summary>
        ''' One-way converter for the item template: a Nothing value yields Nothing without calling
        ''' F, and ConvertBack writes nothing back.
        ''' </summary>
        Private Class FuncConverter
            Implements Data.IValueConverter
            Private ReadOnly F As Func(Of Object, String)
            Public Sub New(f As Func(Of Object, String))
                Me.F = f
            End Sub
            Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.Convert
                Return If(value Is Nothing, Nothing, F(value))
            End Function
            Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements Data.IValueConverter.ConvertBack
                Return Data.Binding.DoNothing
            End Function
        End Class

    End Class

    ''' <summary>
    ''' The named connections of the computer.
    ''' </summary>
    Public Class PanelNamedDataSourcesManager

        ''' <summary>
        ''' Options for the data source dialog in named-connection mode; DatasourceNamed is removed
        ''' from the offered types, so a named connection cannot itself be of that type.
        ''' </summary>
        Private Shared Function Opciones(defaultValue As IDataSource) As PanelDataSourceOptions
            Return New PanelDataSourceOptions With {.DefaultValue = defaultValue, .IsNamedDataSource = True, .IsSpecificNamedDataSource = True,
                .AvailableDataSourceTypes = PanelDataSource.AllDataSourceTypes().Where(Function(t) t IsNot GetType(DatasourceNamed)).ToList}
        End Function

        Public Shared Function Show(dataSources As IEnumerable(Of IDataSource)) As PanelResult(Of IEnumerable(Of IDataSource))
            ' Create opens the dialog with no default and edit opens it on ds.CronoClone; the
            ' dialog's Value is returned as is, so a Nothing there adds or changes nothing.
            Return New PanelListManager(Of IDataSource)(Literals.ComputerConnections, dataSources,
                Function() PanelDataSource.ShowDialog(Opciones(Nothing)).Value,
                Function(ds) PanelDataSource.ShowDialog(Opciones(ds.CronoClone)).Value,
                Function(ds) ds.Name).ShowResult()
        End Function

        ''' <summary>
        ''' One of the named connections, by its name; <paramref name="current"/> when cancelled.
        ''' </summary>
        Public Shared Function [Select](current As String) As String
            ' Only the names are offered; with no connections configured the list is empty.
            Dim names = Config.Common.Connections.EmptyIfNull.Select(Function(c) c.Name).ToList
            Return PanelSeleccionObjeto.SelectSingleResultOrDefaultSelected(New PanelSeleccionObjetoOptions(Of String)(names) With {
                .Title = Literals.ComputerConnections, .SelectedItem = current})
        End Function

    End Class

    ''' <summary>
    ''' The network credentials of the hosts.
    ''' </summary>
    Public Class PanelManageNetworkCredentials

        Public Shared Function Show(credentials As IEnumerable(Of HostNetworkCredentials)) As PanelResult(Of IEnumerable(Of HostNetworkCredentials))
            Return New PanelListManager(Of HostNetworkCredentials)(Literals.NetworkCredentials, credentials,
                Function()
                    Dim c As New HostNetworkCredentials
                    ' The new object is filled in by PanelNetworkCredential.Show and returned only
                    ' when that returns True; otherwise Nothing cancels the creation.
                    Return If(PanelNetworkCredential.Show(c), c, Nothing)
                End Function,
                Function(c)
                    ' The editor works on CronoClone; on cancel Nothing is returned and Editar
                    ' keeps the listed item in its slot.
                    Dim copia = c.CronoClone
                    Return If(PanelNetworkCredential.Show(copia), copia, Nothing)
                End Function,
                Function(c) c.Host?.ToString).ShowResult()
        End Function

    End Class

    ''' <summary>
    ''' The named directories (a name for a folder).
    ''' </summary>
    Public Class PanelNamedDirectoriesManager

        Public Shared Function Show(directories As StringDictionary(Of String)) As PanelResult(Of StringDictionary(Of String))
            ' The dictionary is flattened into key/value pairs for the list; a Nothing dictionary
            ' starts an empty list.
            Dim r = New PanelListManager(Of KeyValuePair(Of String, String))(Literals.NamedDirectories, If(directories, New StringDictionary(Of String)).ToList,
                Function() Pedir(Nothing),
                Function(kv) Pedir(kv),
                Function(kv) $"{kv.Key} = {kv.Value}").ShowResult()
            ' A cancelled dialog returns Cancelled, not an empty dictionary.
            If Not r.IsAccepted Then Return PanelResult(Of StringDictionary(Of String)).Cancelled
            Dim d As New StringDictionary(Of String)
            ' The dictionary is rebuilt by key assignment, so pairs whose keys match in
            ' StringDictionary end up as one entry holding the later value.
            For Each kv In r.Value
                d(kv.Key) = kv.Value
            Next
            Return New PanelResult(Of StringDictionary(Of String))(d, True)
        End Function

        ''' <summary>
        ''' Returns Nothing when the name is empty or the folder dialog is cancelled; editing
        ''' pre-fills the current key and opens at the current folder.
        ''' </summary>
        Private Shared Function Pedir(actual As KeyValuePair(Of String, String)?) As KeyValuePair(Of String, String)?
            Dim nombre = PanelCampoTexto.AskText(Literals.Name, Literals.NamedDirectory, actual?.Key)
            If String.IsNullOrEmpty(nombre) Then Return Nothing
            Dim carpeta = SelectFolderDialog.SelectFolder(New SelectFolderDialogOptions With {.Title = nombre, .InitialDirectory = If(actual Is Nothing, Nothing, New DirectoryInfo(actual.Value.Value))})
            If carpeta Is Nothing Then Return Nothing
            Return New KeyValuePair(Of String, String)(nombre, carpeta.FullName)
        End Function

    End Class

    ''' <summary>
    ''' The mail account (SMTP) the program sends with.
    ''' </summary>
    Public Class PanelSmtpAccount
        Public Shared Function Show(mail As MailConfiguration) As Boolean
            Return PanelEditObject.ShowDialog(mail, New PanelEditObjectOptions With {.Title = Literals.SendMail})
        End Function
    End Class

    ''' <summary>
    ''' The proxy of the connections.
    ''' </summary>
    Public Class PanelProxy
        Public Shared Function Show(proxy As INetworkProxy) As Boolean
            ' TrimEnd drops trailing colons from the label, e.g. "Proxy:" becomes "Proxy".
            Return PanelEditObject.ShowDialog(proxy, New PanelEditObjectOptions With {.Title = Literals.ProxyColon.TrimEnd(":"c)})
        End Function
    End Class

    ''' <summary>
    ''' Where the configuration of the computer lives (its own folder, or the machine's).
    ''' </summary>
    Public Class PanelCronoConfigurationFolder
        Public Shared Sub Show()
            Dim machine = Config.Machine
            ' Only the two listed properties are shown, and Save runs only when the editor returns
            ' True.
            If PanelEditObject.ShowDialog(machine, New PanelEditObjectOptions With {.Title = Literals.ConfigurationFolder,
                    .DisplayProperties = {NameOf(MachineConfig.UseMachineConfiguration), NameOf(MachineConfig.ConfigurationDirectory)}}) Then
                machine.Save()
            End If
        End Sub
    End Class

End Namespace
