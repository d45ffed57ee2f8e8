Imports System.Collections
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Paneles

    ''' <summary>
    ''' What <see cref="PanelSeleccionObjeto"/> offers: the items, how each one shows, and which are
    ''' selected at first.
    ''' </summary>
    Public Class PanelSeleccionObjetoOptions(Of T)

        Public Sub New(items As IEnumerable(Of T))
            Me.Items = items
        End Sub

        Public ReadOnly Property Items As IEnumerable(Of T)
        Public Property Title As String
        Public Property StartSize As Size?
        ''' <summary>
        ''' A box that filters the items by their text.
        ''' </summary>
        Public Property ShowFilter As Boolean = True
        ''' <summary>
        ''' A check that selects or clears all the items (multiple selection).
        ''' </summary>
        Public Property ShowAllItem As Boolean
        ''' <summary>
        ''' The property whose value is the text of an item (the item itself when not given).
        ''' </summary>
        Public Property DisplayTextPath As String
        ''' <summary>
        ''' The image of the items.
        ''' </summary>
        Public Property ImagePath As String
        ''' <summary>
        ''' Other images: the image of the first Boolean property (key) that is True in the item.
        ''' </summary>
        Public Property ImageSelectors As IEnumerable(Of KeyValuePair(Of String, String))
        ''' <summary>
        ''' A DataTemplate of the items, or a ResourceDictionary with the templates of their types.
        ''' </summary>
        Public Property ItemTemplate As Object
        Public Property SelectedItem As T
        Public Property SelectedItems As IEnumerable(Of T)

    End Class

    ''' <summary>
    ''' A dialog that selects one or several items of a list.
    ''' </summary>
    Public Class PanelSeleccionObjeto
        Inherits PanelBase

        Private ReadOnly Lista As New ListBox
        Private ReadOnly AllItems As IList
        Private ReadOnly DisplayTextPath As String

        Private Sub New(title As String, items As IEnumerable, multiple As Boolean, showFilter As Boolean, showAll As Boolean,
                        displayTextPath As String, imagePath As String, imageSelectors As IEnumerable(Of KeyValuePair(Of String, String)), itemTemplate As Object)
            MyBase.New(title)
            AllItems = items.Cast(Of Object).ToList
            Me.DisplayTextPath = displayTextPath
            Dim root As New DockPanel With {.Margin = New Thickness(6)}
            If showFilter Then
                Dim filtro As New TextBox With {.Margin = New Thickness(0, 0, 0, 4)}
                AddHandler filtro.TextChanged, Sub() Filtrar(filtro.Text)
                DockPanel.SetDock(filtro, Dock.Top)
                root.Children.Add(filtro)
            End If
            If multiple AndAlso showAll Then
                Dim todos As New CheckBox With {.Content = Literals.All, .Margin = New Thickness(0, 0, 0, 4)}
                AddHandler todos.Click, Sub() If todos.IsChecked Then Lista.SelectAll() Else Lista.UnselectAll()
                DockPanel.SetDock(todos, Dock.Top)
                root.Children.Add(todos)
            End If
            Lista.SelectionMode = If(multiple, SelectionMode.Multiple, SelectionMode.Single)
            Lista.ItemsSource = AllItems
            If TypeOf itemTemplate Is DataTemplate Then
                Lista.ItemTemplate = itemTemplate
            ElseIf TypeOf itemTemplate Is ResourceDictionary Then
                Resources.MergedDictionaries.Add(itemTemplate)
            Else
                Dim f As New FrameworkElementFactory(GetType(Controls.ImagenConTexto))
                f.SetValue(Controls.ImagenConTexto.TextProperty, New Binding(If(displayTextPath, "")))
                f.SetValue(Controls.ImagenConTexto.ImageSourceProperty, New Binding With {.Converter = New ImageSelector(imagePath, imageSelectors)})
                f.SetValue(Controls.ImagenConTexto.KeepImageSpaceProperty, imagePath IsNot Nothing OrElse imageSelectors IsNot Nothing)
                Lista.ItemTemplate = New DataTemplate With {.VisualTree = f}
            End If
            AddHandler Lista.MouseDoubleClick, Sub() If Not multiple AndAlso Lista.SelectedItem IsNot Nothing Then Aceptar()
            root.Children.Add(Lista)
            Content = root
            StartSize = New Size(400, 450)
            AcceptIconVisible = False
        End Sub

        Private Sub Filtrar(filtro As String)
            Dim v = CollectionViewSource.GetDefaultView(AllItems)
            If String.IsNullOrEmpty(filtro) Then
                v.Filter = Nothing
            Else
                v.Filter = Function(o) TextoDe(o).IndexOf(filtro, StringComparison.CurrentCultureIgnoreCase) >= 0
            End If
        End Sub

        Private Function TextoDe(o As Object) As String
            If String.IsNullOrEmpty(DisplayTextPath) Then Return If(o?.ToString, "")
            Return If(o?.GetType().GetProperty(DisplayTextPath)?.GetValue(o)?.ToString, "")
        End Function

        Private Shared Function Crear(Of T)(o As PanelSeleccionObjetoOptions(Of T), multiple As Boolean) As PanelSeleccionObjeto
            Dim p As New PanelSeleccionObjeto(o.Title, o.Items.EmptyIfNull, multiple, o.ShowFilter, o.ShowAllItem, o.DisplayTextPath, o.ImagePath, o.ImageSelectors, o.ItemTemplate)
            If o.StartSize.HasValue Then p.StartSize = o.StartSize.Value
            If multiple Then
                For Each i In o.SelectedItems.EmptyIfNull
                    p.Lista.SelectedItems.Add(i)
                Next
            ElseIf o.SelectedItem IsNot Nothing Then
                p.Lista.SelectedItem = o.SelectedItem
            End If
            Return p
        End Function

        Public Shared Function SelectSingle(Of T)(options As PanelSeleccionObjetoOptions(Of T)) As PanelResult(Of T)
            Dim p = Crear(options, False)
            If VentanaBase.MostrarVentana(p) AndAlso p.Lista.SelectedItem IsNot Nothing Then Return New PanelResult(Of T)(p.Lista.SelectedItem, True)
            Return PanelResult(Of T).Cancelled
        End Function

        Public Shared Function SelectMultiple(Of T)(options As PanelSeleccionObjetoOptions(Of T)) As PanelResult(Of IEnumerable(Of T))
            Dim p = Crear(options, True)
            If VentanaBase.MostrarVentana(p) Then Return New PanelResult(Of IEnumerable(Of T))(p.Lista.SelectedItems.Cast(Of T).ToList, True)
            Return PanelResult(Of IEnumerable(Of T)).Cancelled
        End Function

        ''' <summary>
        ''' The item chosen, or the one selected at first when cancelled.
        ''' </summary>
        Public Shared Function SelectSingleResultOrDefaultSelected(Of T)(options As PanelSeleccionObjetoOptions(Of T)) As T
            Dim r = SelectSingle(options)
            Return If(r.IsAccepted, r.Value, options.SelectedItem)
        End Function

        ''' <summary>
        ''' The items chosen, or those selected at first when cancelled.
        ''' </summary>
        Public Shared Function SelectMultipleResultOrDefaultSelected(Of T)(options As PanelSeleccionObjetoOptions(Of T)) As IEnumerable(Of T)
            Dim r = SelectMultiple(options)
            Return If(r.IsAccepted, r.Value, options.SelectedItems)
        End Function

        ''' <summary>
        ''' The image of an item: the first selector whose Boolean property is True, else the common image.
        ''' </summary>
        Private Class ImageSelector
            Implements IValueConverter

            Private ReadOnly ImagePath As String
            Private ReadOnly Selectors As IEnumerable(Of KeyValuePair(Of String, String))

            Public Sub New(imagePath As String, selectors As IEnumerable(Of KeyValuePair(Of String, String)))
                Me.ImagePath = imagePath
                Me.Selectors = selectors
            End Sub

            Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
                For Each s In Selectors.EmptyIfNull
                    If TypeOf value?.GetType().GetProperty(s.Key)?.GetValue(value) Is Boolean AndAlso CBool(value.GetType().GetProperty(s.Key).GetValue(value)) Then Return Recursos.BitmapImage(s.Value)
                Next
                Return If(ImagePath Is Nothing, Nothing, Recursos.BitmapImage(ImagePath))
            End Function

            Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
                Return Binding.DoNothing
            End Function

        End Class

    End Class

    ''' <summary>
    ''' What <see cref="VentanaEspera"/> runs and shows.
    ''' </summary>
    Public Class WaitWindowOptions
        Public Property Header As String
        Public Property Action As Action
        ''' <summary>
        ''' An error of the action is thrown to the caller (else it is shown and the result is False).
        ''' </summary>
        Public Property ThrowExecutionExceptions As Boolean
    End Class

    ''' <summary>
    ''' A window that waits for an action run out of the UI thread.
    ''' </summary>
    Public Class VentanaEspera

        ''' <summary>
        ''' Runs the action while the window shows; True when it ended without error.
        ''' </summary>
        Public Shared Function MostrarDialogo(options As WaitWindowOptions) As Boolean
            Dim w As New Window With {.Title = options.Header, .Content = New TextBlock With {.Text = options.Header, .Margin = New Thickness(24)},
                .SizeToContent = SizeToContent.WidthAndHeight, .WindowStartupLocation = WindowStartupLocation.CenterScreen, .ResizeMode = ResizeMode.NoResize}
            Dim err As Exception = Nothing
            AddHandler w.Loaded, Async Sub()
                                     Try
                                         Await Task.Run(options.Action)
                                     Catch ex As Exception
                                         err = ex
                                     End Try
                                     w.Close()
                                 End Sub
            w.ShowDialog()
            If err Is Nothing Then Return True
            If options.ThrowExecutionExceptions Then Throw err
            UserInteraction.Box(err)
            Return False
        End Function

    End Class

End Namespace

Namespace Paneles

    ''' <summary>
    ''' Shows a tree of nodes (read only).
    ''' </summary>
    Public Class PanelMostrarNodos
        Inherits PanelBase

        Private Sub New(titulo As String, nodo As Nodo)
            MyBase.New(titulo)
            Content = New Controls.TreeViewExtendido With {.NodoPadre = nodo, .Margin = New Thickness(6)}
            StartSize = New Size(450, 550)
            MostrarBtnCancelar = False
            BtnAceptarSoloCierra = True
            AcceptIconVisible = False
        End Sub

        Public Shared Sub Mostrar(titulo As String, nodo As Nodo)
            VentanaBase.MostrarVentana(New PanelMostrarNodos(titulo, nodo))
        End Sub

    End Class

    ''' <summary>
    ''' Chooses one of the databases of a data source.
    ''' </summary>
    Public Class PanelSelectDatabase

        ''' <summary>
        ''' The database chosen, or <paramref name="current"/> when cancelled.
        ''' </summary>
        Public Shared Function Show(ds As IDataSource, current As String) As String
            Dim names = SydadexApplication.ExecuteLongFunction(Function() ds.Databases())
            Return PanelSeleccionObjeto.SelectSingleResultOrDefaultSelected(New PanelSeleccionObjetoOptions(Of String)(names) With {
                .Title = Literals.Databases, .SelectedItem = current, .ImagePath = "/Resources/img/16x16/data.png"})
        End Function

    End Class

End Namespace

Namespace Paneles

    ''' <summary>
    ''' What <see cref="PanelCampoTexto"/> asks.
    ''' </summary>
    Public Class PanelTextFieldOptions
        Public Property Title As String
        ''' <summary>
        ''' The label of the field.
        ''' </summary>
        Public Property Description As String
        Public Property DefaultValue As String
        ''' <summary>
        ''' Checks the text before the dialog is accepted (it tells the user why when it refuses).
        ''' </summary>
        Public Property ValidateFunction As Func(Of String, Boolean)
    End Class

    ''' <summary>
    ''' A dialog that asks for a text.
    ''' </summary>
    Public Class PanelCampoTexto
        Inherits PanelBase

        Private ReadOnly Campo As New TextBox
        Private ReadOnly Validate As Func(Of String, Boolean)

        Private Sub New(options As PanelTextFieldOptions)
            MyBase.New(If(options.Title, options.Description))
            Validate = options.ValidateFunction
            Dim p As New StackPanel With {.Margin = New Thickness(8)}
            p.Children.Add(New Label With {.Content = options.Description})
            Campo.Text = options.DefaultValue
            p.Children.Add(Campo)
            Content = p
            AddHandler Loaded, Sub()
                                   Campo.Focus()
                                   Campo.SelectAll()
                               End Sub
            StartSize = New Size(400, 170)
            IsHeightSizable = False
            AcceptIconVisible = False
        End Sub

        Public ReadOnly Property Texto As String
            Get
                Return Campo.Text
            End Get
        End Property

        Public Overrides Function GuardarCambios() As Boolean
            Return Validate Is Nothing OrElse Validate(Texto)
        End Function

        ''' <summary>
        ''' The text given, accepted or not.
        ''' </summary>
        Public Shared Function AskText(options As PanelTextFieldOptions) As PanelResult(Of String)
            Dim p As New PanelCampoTexto(options)
            If VentanaBase.MostrarVentana(p) Then Return New PanelResult(Of String)(p.Texto, True)
            Return PanelResult(Of String).Cancelled
        End Function

        ''' <summary>
        ''' The text given (Nothing when cancelled).
        ''' </summary>
        Public Shared Function AskText(description As String, title As String, defaultValue As String) As String
            Dim r = AskText(New PanelTextFieldOptions With {.Description = description, .Title = title, .DefaultValue = defaultValue})
            Return If(r.IsAccepted, r.Value, Nothing)
        End Function

    End Class

End Namespace

Namespace Paneles

    ''' <summary>
    ''' A dialog that edits one value of a plain type (text, number, date, Boolean, enum, URI).
    ''' </summary>
    Public Class PanelEditValue
        Inherits PanelBase

        Private ReadOnly Tipo As Type
        Private ReadOnly Editor As Control

        Private Sub New(tipo As Type, value As Object, name As String)
            MyBase.New(name)
            Me.Tipo = If(Nullable.GetUnderlyingType(tipo), tipo)
            Dim p As New StackPanel With {.Margin = New Thickness(8)}
            p.Children.Add(New Label With {.Content = name})
            If Me.Tipo Is GetType(Boolean) Then
                Editor = New CheckBox With {.IsChecked = CBool(If(value, False))}
            ElseIf Me.Tipo.IsEnum Then
                Editor = New ComboBox With {.ItemsSource = [Enum].GetValues(Me.Tipo), .SelectedItem = value}
            Else
                Dim v As New Controls.ValueEditor
                v.Value = value
                Editor = v
            End If
            p.Children.Add(Editor)
            Content = p
            StartSize = New Size(400, 170)
            IsHeightSizable = False
            AcceptIconVisible = False
        End Sub

        Private Function Valor() As Object
            If TypeOf Editor Is CheckBox Then Return DirectCast(Editor, CheckBox).IsChecked = True
            If TypeOf Editor Is ComboBox Then Return DirectCast(Editor, ComboBox).SelectedItem
            Dim text = DirectCast(Editor, Controls.ValueEditor).Text
            If Tipo Is GetType(String) OrElse Tipo Is GetType(Object) OrElse Tipo Is GetType(ValueType) Then Return text
            If text.Length = 0 Then Return Nothing
            If Tipo Is GetType(Uri) Then Return New Uri(text, UriKind.RelativeOrAbsolute)
            Return Convert.ChangeType(text, Tipo, Globalization.CultureInfo.CurrentCulture)
        End Function

        Public Overrides Function GuardarCambios() As Boolean
            Try
                Valor()
                Return True
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is UriFormatException
                UserInteraction.Box(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The value edited, or <paramref name="value"/> when cancelled.
        ''' </summary>
        Public Shared Function Show(t As Type, value As Object, name As String) As Object
            Dim u = If(Nullable.GetUnderlyingType(t), t)
            If Not (u.IsPrimitive OrElse u.IsEnum OrElse u Is GetType(String) OrElse u Is GetType(Uri) OrElse u Is GetType(Decimal) OrElse u Is GetType(Date) OrElse u Is GetType(ValueType) OrElse u Is GetType(Object)) Then
                ' An object: its properties are edited on a copy, kept when accepted.
                Dim obj = If(value?.CronoClone, If(u.IsAbstract OrElse u.GetConstructor(Type.EmptyTypes) Is Nothing, Nothing, Activator.CreateInstance(u)))
                If obj Is Nothing Then Return value
                Return If(PanelEditObject.ShowDialog(obj, New PanelEditObjectOptions With {.Title = name}), obj, value)
            End If
            Dim p As New PanelEditValue(t, value, name)
            Return If(VentanaBase.MostrarVentana(p), p.Valor(), value)
        End Function

    End Class

End Namespace

Namespace Paneles

    ''' <summary>
    ''' Chooses the type of a new job (an action that can be saved as a job file).
    ''' </summary>
    Public Class PanelNewJob

        ''' <summary>
        ''' The type chosen, or Nothing when cancelled.
        ''' </summary>
        Public Shared Function SelectJobType() As Type
            Dim types = GetType(EngineAction).CreatorClasses().OrderBy(Function(t) t.Name).ToList
            Return PanelSeleccionObjeto.SelectSingleResultOrDefaultSelected(New PanelSeleccionObjetoOptions(Of Type)(types) With {
                .Title = Literals.NewJob, .DisplayTextPath = NameOf(Type.Name)})
        End Function

    End Class

End Namespace

Namespace Paneles

    ''' <summary>
    ''' Shows the rows of a table.
    ''' </summary>
    Public Class PanelDataTable
        Inherits PanelBase

        Private Sub New(table As DataTable, editable As Boolean)
            MyBase.New(If(table.TableName, Literals.Data))
            Content = New DataGrid With {.ItemsSource = table.DefaultView, .IsReadOnly = Not editable, .Margin = New Thickness(6)}
            StartSize = New Size(800, 500)
            MostrarBtnCancelar = editable
            BtnAceptarSoloCierra = Not editable
            AcceptIconVisible = False
        End Sub

        ''' <summary>
        ''' Shows the table (editable or not); True when it was accepted.
        ''' </summary>
        Public Shared Function Show(table As DataTable, editable As Boolean) As Boolean
            Return VentanaBase.MostrarVentana(New PanelDataTable(table, editable))
        End Function

    End Class

    ''' <summary>
    ''' Edits the credentials of a vendor (a new one when given Nothing: its kind is chosen first).
    ''' </summary>
    Public Class PanelVendorCredentials

        ''' <summary>
        ''' The credentials edited (a copy of the given ones), or Nothing when cancelled.
        ''' </summary>
        Public Shared Function ShowDialog(Optional credentials As IVendorCredentials = Nothing) As IVendorCredentials
            Dim edited = credentials?.CronoClone
            If edited Is Nothing Then
                Dim types = GetType(IVendorCredentials).CreatorClasses().OrderBy(Function(x) x.Name).ToList
                Dim tipo = PanelSeleccionObjeto.SelectSingleResultOrDefaultSelected(New PanelSeleccionObjetoOptions(Of Type)(types) With {
                    .Title = Literals.Credentials, .DisplayTextPath = NameOf(Type.Name)})
                If tipo Is Nothing Then Return Nothing
                edited = DirectCast(Activator.CreateInstance(tipo), IVendorCredentials)
            End If
            Return If(PanelEditObject.ShowDialog(edited, New PanelEditObjectOptions With {.Title = Literals.Credentials}), edited, Nothing)
        End Function

    End Class

    ''' <summary>
    ''' Shows a request of the execution history.
    ''' </summary>
    Public Class PanelRenreVoExecutionRequest

        Public Shared Sub Show(request As RenreVoExecutionRequest)
            PanelEditObject.ShowDialog(request, New PanelEditObjectOptions With {.Title = Literals.Request})
        End Sub

    End Class

End Namespace

''' <summary>
''' The bytes of an image.
''' </summary>
Public Class ImageBytes
    Implements IImageBytes

    Public Sub New()
    End Sub

    Public Sub New(data As Byte())
        Me.Data = data
    End Sub

    Public Property Data As Byte() Implements IImageBytes.Data

End Class
