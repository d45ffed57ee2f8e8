' Builds reflection-driven property editing for WPF. ObjectEditorView rebuilds one row for each
' readable, non-indexed public property of its Instance whenever any of its four dependency
' properties changes. Each row binds to an ObjectEditorProperty, which reads the property by
' reflection and converts values through Clon.ConvertValue before writing them.
' ObjectEditorProperty.Editor picks, from this assembly, the concrete PropertyEditor(Of T)
' subclass with the most specific T that accepts the property's type. PropertyEditor(Of T) wraps
' either a property of an object or a lone value, raises its change events on every SetValue, and
' switches between display and in-place editing. InstanceNode links edited objects so an
' EngineContext can be found up the chain.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' How the object editor shows one property: the values offered for it.
''' </summary>
Public Class PropertyDisplayMetadata
    ''' <summary>
    ''' When this is not Nothing, ObjectEditorView shows the property as a combo box of these items,
    ''' checked before the Boolean and enum cases.
    ''' </summary>
    Public Property AvailableOptions As IEnumerable
End Class

Public Module ExtensionesDeFrameworkElement

    ''' <summary>
    ''' The width of the text in the element's font.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function GetTextWidth(element As Control, text As String) As Double
        ' Nothing measures as an empty string. The font comes from the element and the DPI from
        ' where the element is shown, so the width matches what it renders; the brush doesn't
        ' change the width.
        Dim ft As New FormattedText(If(text, ""), CultureInfo.CurrentUICulture, FlowDirection.LeftToRight,
                                    New Typeface(element.FontFamily, element.FontStyle, element.FontWeight, element.FontStretch),
                                    element.FontSize, Brushes.Black, VisualTreeHelper.GetDpi(element).PixelsPerDip)
        ' Trailing spaces count, so "ab  " measures wider than "ab".
        Return ft.WidthIncludingTrailingWhitespace
    End Function

End Module

Namespace Controls

    ''' <summary>
    ''' An object whose properties an object editor shows, with the node of the object that holds it.
    ''' </summary>
    Public Class InstanceNode
        Public Sub New(instance As Object, parent As InstanceNode)
            Me.Instance = instance
            Me.Parent = parent
        End Sub
        Public ReadOnly Property Instance As Object
        Public ReadOnly Property Parent As InstanceNode

        ''' <summary>The engine context of the nearest edited object (up the chain) that has an EngineContext property.</summary>
        Public ReadOnly Property EngineContext As EngineContext
            Get
                ' Only a property named EngineContext with return type EngineContext matches. A
                ' Nothing instance yields Nothing here, so the lookup falls to the parent.
                Dim prop = Instance?.GetType.GetProperty("EngineContext", GetType(EngineContext))
                Dim own = If(prop Is Nothing, Nothing, TryCast(prop.GetValue(Instance), EngineContext))
                ' The object's own context wins. Otherwise the lookup recurses up through Parent,
                ' and a root without one gives Nothing.
                Return If(own, Parent?.EngineContext)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The editor of one property of an object (or of a lone value): its text, its commands, its
    ''' edit in place (<see cref="AllowEditMode"/>) or in a dialog (<see cref="ShowEditor"/>).
    ''' </summary>
    Public MustInherit Class PropertyEditor(Of T)
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raised only through RaiseValueChanged, which runs after every SetValue.
        ''' </summary>
        Public Event ValueChanged As EventHandler

        Protected _EditView As ValueEditor

        ''' <summary>
        ''' Edits a lone value (no property).
        ''' </summary>
        Public Sub New(obj As Object)
            ' With no property, GetValue returns obj until SetValue stores a lone value.
            Me.New(Nothing, obj, Nothing)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            Me.New(Nothing, obj, node)
        End Sub

        ''' <summary>
        ''' Edits the property <paramref name="prop"/> of <paramref name="obj"/> (or obj itself when prop is Nothing).
        ''' </summary>
        Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
            Me.Property = prop
            Me.Instance = obj
            Me.Node = node
            ' Edit is enabled unless the property lacks a setter. Clear also needs a non-Nothing
            ' value, and RaiseValueChanged re-queries its CanExecute after each change.
            EditCommand = New Comando(Literals.Edit, Sub() EditValue(), Function() Not IsReadOnly)
            ClearCommand = New Comando(Literals.Delete, Sub() SetValue(Nothing), Function() Not IsReadOnly AndAlso GetValue() IsNot Nothing)
        End Sub

        Public ReadOnly Property [Property] As PropertyInfo
        Public ReadOnly Property Instance As Object
        Public ReadOnly Property Node As InstanceNode

        Public ReadOnly Property EngineContext As EngineContext
            Get
                Return Node?.EngineContext
            End Get
        End Property
        Public ReadOnly Property EditCommand As Comando
        Public ReadOnly Property ClearCommand As Comando

        Private _LoneValue As Object

        Public ReadOnly Property IsReadOnly As Boolean
            Get
                ' Only a property without a setter is read-only; a lone value can always be set.
                Return [Property] IsNot Nothing AndAlso Not [Property].CanWrite
            End Get
        End Property

        Public Function GetValue() As Object
            If [Property] Is Nothing Then Return If(_LoneValue, Instance)
            Return [Property].GetValue(Instance)
        End Function

        Public Sub SetValue(value As Object)
            If [Property] Is Nothing Then
                _LoneValue = value
            Else
                ' The value is passed through Clon.ConvertValue with the property's declared type
                ' before the reflection set, so an editor may hand over a value of another type.
                [Property].SetValue(Instance, Clon.ConvertValue(value, [Property].PropertyType))
            End If
            RaiseValueChanged()
        End Sub

        Public ReadOnly Property Value As T
            Get
                ' Casts the current value to T; Nothing gives the default of T.
                Return CType(GetValue(), T)
            End Get
        End Property

        ''' <summary>
        ''' The type of the edited value.
        ''' </summary>
        Public ReadOnly Property ValueType As Type
            Get
                ' A property's declared type takes precedence over T. For example, a
                ' PropertyEditor(Of Object) on an Integer property reports Integer, which
                ' EditValue then passes to ShowEditor.
                Return If([Property]?.PropertyType, GetType(T))
            End Get
        End Property

        Protected Overridable Sub RaiseValueChanged()
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
            ' An empty property name tells WPF bindings that every property changed, so Value,
            ' DisplayView and DisplayText are read again.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(String.Empty))
            ClearCommand.RaiseCanExecuteChanged()
        End Sub

        Private _IsInEditMode As Boolean
        Public ReadOnly Property IsInEditMode As Boolean
            Get
                Return _IsInEditMode
            End Get
        End Property

        ''' <summary>
        ''' Starts editing in place, when the editor allows it.
        ''' </summary>
        Public Sub BeginEditMode()
            ' AllowEditMode returns Object, so CBool converts it. The base returns False, so only
            ' overrides can enter edit mode.
            If IsReadOnly OrElse Not CBool(AllowEditMode()) Then Return
            _IsInEditMode = True
            ' Announcing DisplayView makes bound UI call GetDisplayView again, where an override
            ' can return its in-place editor while IsInEditMode is True.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(DisplayView)))
        End Sub

        Friend Overridable Sub EndEditMode(acceptChanges As Boolean)
            ' The base ignores acceptChanges and only leaves edit mode; an override can commit or
            ' drop the edit before calling it.
            _IsInEditMode = False
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(DisplayView)))
        End Sub

        Protected Sub OnEditorLostFocus(sender As Object, e As RoutedEventArgs)
            ' Losing focus ends editing and accepts the changes.
            EndEditMode(True)
        End Sub

        Public ReadOnly Property DisplayView As FrameworkElement
            Get
                ' Each read builds a new element through GetDisplayView.
                Return GetDisplayView()
            End Get
        End Property

        ''' <summary>
        ''' What the editor shows: the text of the value (the in-place editor while editing).
        ''' </summary>
        Protected Overridable Function GetDisplayView() As FrameworkElement
            Return New TextBlock With {.Text = DisplayText()}
        End Function

        Public Overridable Function AllowEditMode() As Object
            Return False
        End Function

        ''' <summary>
        ''' Opens the dialog of the value; returns the new value.
        ''' </summary>
        Public Overridable Function ShowEditor(t As Type) As Object
            ' The base returns the current value, so EditValue writes it back unchanged but still
            ' raises ValueChanged.
            Return GetValue()
        End Function

        ''' <summary>
        ''' Edits the value in its dialog and keeps what it returns.
        ''' </summary>
        Public Sub EditValue()
            If IsReadOnly Then Return
            ' The dialog's result is always stored, and the change events fire even when the value
            ' is the same.
            SetValue(ShowEditor(ValueType))
        End Sub

        Public Overridable Sub OnDoubleClick()
            ' In-place editing takes precedence; the dialog opens only when the editor refuses
            ' in-place editing.
            If CBool(AllowEditMode()) Then BeginEditMode() Else EditValue()
        End Sub

        Public Overridable Function Commands() As IEnumerable(Of Comando)
            Return {EditCommand, ClearCommand}
        End Function

        Public Overridable Function DisplayText() As String
            Return GetValue()?.ToString
        End Function

    End Class

    ''' <summary>
    ''' The in-place editor of a value: a text box that gives back the value in the type it was
    ''' given (the property editors of the plain types use it).
    ''' </summary>
    Public Class ValueEditor
        Inherits TextBox

        Private ValueType_ As Type

        ''' <summary>
        ''' The types that the in-place editor edits: those of the editors of the plain types.
        ''' </summary>
        Public Shared ReadOnly Property CustomEditorsTypes As IEnumerable(Of Type)
            Get
                ' Scans this assembly for concrete classes whose direct base is
                ' CommonPropertyTypesEditor(Of X) and collects each X once. A class that derives
                ' from it through an intermediate class is not counted.
                Return GetType(ValueEditor).Assembly.GetTypes().
                    Where(Function(t) Not t.IsAbstract AndAlso t.BaseType IsNot Nothing AndAlso t.BaseType.IsGenericType AndAlso
                                      t.BaseType.GetGenericTypeDefinition() Is GetType(CommonPropertyTypesEditor(Of ))).
                    Select(Function(t) t.BaseType.GetGenericArguments()(0)).Distinct().ToList()
            End Get
        End Property

        Public Property Value As Object
            Get
                ' With no recorded type, or a String type, the raw text is returned. For any other
                ' type, empty text means Nothing.
                If ValueType_ Is Nothing OrElse ValueType_ Is GetType(String) Then Return Text
                If Text.Length = 0 Then Return Nothing
                If ValueType_ Is GetType(Uri) Then Return New Uri(Text, UriKind.RelativeOrAbsolute)
                ' Enum.Parse takes a member name or a number, and throws on text that is neither.
                If ValueType_.IsEnum Then Return [Enum].Parse(ValueType_, Text)
                ' Parsing uses the current culture; for example, "1,5" becomes 1.5 as a Double in
                ' a culture whose decimal separator is a comma. Text that doesn't parse throws.
                Return Convert.ChangeType(Text, ValueType_, CultureInfo.CurrentCulture)
            End Get
            Set(value As Object)
                ' The runtime type of the value given decides what the getter converts text back
                ' to. Nothing leaves no type, so the getter then returns plain text.
                ValueType_ = value?.GetType()
                ' Formattable values are written with the current culture, so the getter parses
                ' them back with the same culture.
                Text = If(TryCast(value, IFormattable)?.ToString(Nothing, CultureInfo.CurrentCulture), value?.ToString)
            End Set
        End Property

    End Class

    Namespace ObjectEditor

        Public Module ObjectEditorProperties
            ''' <summary>
            ''' The width of the labels of an object editor (attached to it or to its panel).
            ''' </summary>
            Public ReadOnly LabelsWidthProperty As DependencyProperty = DependencyProperty.RegisterAttached("LabelsWidth", GetType(Double), GetType(ObjectEditorProperties), New FrameworkPropertyMetadata(100.0, FrameworkPropertyMetadataOptions.Inherits))

            ''' <summary>
            ''' The default is 100, and the Inherits flag makes a value set on a container reach
            ''' every editor inside it.
            ''' </summary>
            Public Function GetLabelsWidth(element As DependencyObject) As Double
                Return element.GetValue(LabelsWidthProperty)
            End Function

            Public Sub SetLabelsWidth(element As DependencyObject, value As Double)
                element.SetValue(LabelsWidthProperty, value)
            End Sub
        End Module

        ''' <summary>
        ''' A property of an object as the object editor shows it: its label and its editor.
        ''' </summary>
        Public Class ObjectEditorProperty

            Public Sub New(prop As PropertyInfo, instance As Object)
                Me.New(prop, instance, Nothing)
            End Sub

            ''' <summary>
            ''' With metadata Nothing, AvailableOptions is Nothing and the row falls back to a field
            ''' chosen by type.
            ''' </summary>
            Public Sub New(prop As PropertyInfo, instance As Object, metadata As PropertyDisplayMetadata)
                Me.Property = prop
                Me.Instance = instance
                Me.Metadata = metadata
            End Sub

            Public ReadOnly Property [Property] As PropertyInfo
            Public ReadOnly Property Instance As Object
            Public ReadOnly Property Metadata As PropertyDisplayMetadata
            ''' <summary>
            ''' When True, the label gets a trailing colon; ObjectEditorView sets it for every row.
            ''' </summary>
            Public Property LabelWithColon As Boolean

            ''' <summary>
            ''' The label: the DisplayName (or Description) attribute of the property, or its name.
            ''' </summary>
            Public ReadOnly Property PropertyDisplayName As String
                Get
                    ' Lookup order is DisplayName, then Description, then the property name; an
                    ' empty attribute text also falls through to the next one.
                    Dim n = [Property].GetCustomAttribute(Of DisplayNameAttribute)()?.DisplayName
                    If String.IsNullOrEmpty(n) Then n = [Property].GetCustomAttribute(Of DescriptionAttribute)()?.Description
                    If String.IsNullOrEmpty(n) Then n = [Property].Name
                    Return If(LabelWithColon, n & ":", n)
                End Get
            End Property

            Public Property Value As Object
                Get
                    Return [Property].GetValue(Instance)
                End Get
                Set(value As Object)
                    ' The assigned value is converted to the property's declared type before the
                    ' reflection set.
                    [Property].SetValue(Instance, Clon.ConvertValue(value, [Property].PropertyType))
                End Set
            End Property

            Public ReadOnly Property AvailableOptions As IEnumerable
                Get
                    Return Metadata?.AvailableOptions
                End Get
            End Property

            Private _Editor As Object
            ''' <summary>
            ''' The property editor of the most specific type that takes the property's type (Nothing
            ''' when there is none).
            ''' </summary>
            Public ReadOnly Property Editor As Object
                Get
                    ' The editor is cached once created. When no editor type fits, _Editor stays
                    ' Nothing and the assembly is searched again on each read.
                    If _Editor Is Nothing Then
                        Dim t = EditorType([Property].PropertyType)
                        ' The chosen type needs a constructor taking a PropertyInfo, an Object and
                        ' an InstanceNode. The node has no parent, so EngineContext is found only
                        ' on Instance itself.
                        If t IsNot Nothing Then _Editor = Activator.CreateInstance(t, [Property], Instance, New InstanceNode(Instance, Nothing))
                    End If
                    Return _Editor
                End Get
            End Property

            Private Shared Function EditorType(propertyType As Type) As Type
                Dim best As Type = Nothing, bestArg As Type = Nothing
                ' Open generic and abstract types are skipped, since they can't be instantiated.
                For Each t In GetType(ObjectEditorProperty).Assembly.GetTypes().Where(Function(x) Not x.IsAbstract AndAlso Not x.IsGenericTypeDefinition)
                    Dim b = t.BaseType
                    ' Walks up the base classes until one is a PropertyEditor(Of X), so editors
                    ' that derive from it indirectly also count.
                    Do While b IsNot Nothing AndAlso Not (b.IsGenericType AndAlso b.GetGenericTypeDefinition() Is GetType(PropertyEditor(Of )))
                        b = b.BaseType
                    Loop
                    If b Is Nothing Then Continue For
                    Dim arg = b.GetGenericArguments()(0)
                    ' The editor's X must accept the property's type, for example Object or String
                    ' for a String property.
                    If Not arg.IsAssignableFrom(propertyType) Then Continue For
                    ' A later candidate replaces the best when its X is the same as or more
                    ' derived than the best's X. For a String property, editors of Object and of
                    ' String end with String in either scan order; with two editors of the same X,
                    ' the later one wins.
                    If bestArg Is Nothing OrElse bestArg.IsAssignableFrom(arg) Then best = t : bestArg = arg
                Next
                Return best
            End Function

        End Class


        ''' <summary>
        ''' Edits the properties of an object: a row for each (its label and a field), less the ignored
        ''' ones, or only the listed ones.
        ''' </summary>
        Public Class ObjectEditorView
            Inherits ItemsControl

            ''' <summary>
            ''' All four properties share OnChanged, so a change to any of them rebuilds every row.
            ''' </summary>
            Public Shared ReadOnly InstanceProperty As DependencyProperty = DependencyProperty.Register(NameOf(Instance), GetType(Object), GetType(ObjectEditorView), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
            Public Shared ReadOnly DisplayPropertiesProperty As DependencyProperty = DependencyProperty.Register(NameOf(DisplayProperties), GetType(IEnumerable(Of String)), GetType(ObjectEditorView), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
            Public Shared ReadOnly IgnorePropertiesProperty As DependencyProperty = DependencyProperty.Register(NameOf(IgnoreProperties), GetType(IEnumerable(Of String)), GetType(ObjectEditorView), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))
            Public Shared ReadOnly PropertiesMetadataProperty As DependencyProperty = DependencyProperty.Register(NameOf(PropertiesMetadata), GetType(Dictionary(Of String, PropertyDisplayMetadata)), GetType(ObjectEditorView), New FrameworkPropertyMetadata(Nothing, AddressOf OnChanged))

            Public Property Instance As Object
                Get
                    Return GetValue(InstanceProperty)
                End Get
                Set(value As Object)
                    SetValue(InstanceProperty, value)
                End Set
            End Property

            Public Property DisplayProperties As IEnumerable(Of String)
                Get
                    Return GetValue(DisplayPropertiesProperty)
                End Get
                Set(value As IEnumerable(Of String))
                    SetValue(DisplayPropertiesProperty, value)
                End Set
            End Property

            Public Property IgnoreProperties As IEnumerable(Of String)
                Get
                    Return GetValue(IgnorePropertiesProperty)
                End Get
                Set(value As IEnumerable(Of String))
                    SetValue(IgnorePropertiesProperty, value)
                End Set
            End Property

            Public Property PropertiesMetadata As Dictionary(Of String, PropertyDisplayMetadata)
                Get
                    Return GetValue(PropertiesMetadataProperty)
                End Get
                Set(value As Dictionary(Of String, PropertyDisplayMetadata))
                    SetValue(PropertiesMetadataProperty, value)
                End Set
            End Property

            Private Shared Sub OnChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
                DirectCast(d, ObjectEditorView).Rebuild()
            End Sub

            Private Sub Rebuild()
                ' Rows are rebuilt from scratch, and a Nothing Instance leaves the view empty.
                Items.Clear()
                If Instance Is Nothing Then Return
                For Each p In Instance.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                    ' Write-only properties and indexers get no row.
                    If Not p.CanRead OrElse p.GetIndexParameters().Length > 0 Then Continue For
                    ' The ignore list is applied first. DisplayProperties Nothing shows every
                    ' property, while an empty list shows none. Rows keep reflection order, not
                    ' the order of DisplayProperties.
                    If IgnoreProperties.EmptyIfNull.Contains(p.Name) Then Continue For
                    If DisplayProperties IsNot Nothing AndAlso Not DisplayProperties.Contains(p.Name) Then Continue For
                    Dim meta As PropertyDisplayMetadata = Nothing
                    ' A property without an entry keeps meta as Nothing.
                    PropertiesMetadata?.TryGetValue(p.Name, meta)
                    Items.Add(Row(New ObjectEditorProperty(p, Instance, meta) With {.LabelWithColon = True}))
                Next
            End Sub

            Private Function Row(prop As ObjectEditorProperty) As FrameworkElement
                Dim g As New DockPanel With {.DataContext = prop, .Margin = New Thickness(0, 2, 0, 2)}
                Dim label As New TextBlock With {.Text = prop.PropertyDisplayName, .VerticalAlignment = VerticalAlignment.Center}
                ' The label width follows the LabelsWidth value seen on this view, which it may
                ' inherit from an ancestor.
                label.SetBinding(TextBlock.WidthProperty, New Data.Binding With {.Source = Me, .Path = New PropertyPath(LabelsWidthProperty)})
                g.Children.Add(label)
                ' Only properties with a setter bind two-way; the others bind one-way, which shows
                ' the value without writing it back.
                Dim binding As New Data.Binding(NameOf(ObjectEditorProperty.Value)) With {.Mode = If(prop.Property.CanWrite, Data.BindingMode.TwoWay, Data.BindingMode.OneWay)}
                Dim field As FrameworkElement
                ' The field is chosen in this order: a combo of the given options, a check box for
                ' Boolean, a combo of an enum's values, otherwise a text box. A Nullable(Of
                ' Boolean) property gets a text box, because its type is not Boolean.
                If prop.AvailableOptions IsNot Nothing Then
                    Dim cb As New ComboBox With {.ItemsSource = prop.AvailableOptions}
                    cb.SetBinding(ComboBox.SelectedItemProperty, binding)
                    field = cb
                ElseIf prop.Property.PropertyType Is GetType(Boolean) Then
                    Dim chk As New CheckBox
                    chk.SetBinding(CheckBox.IsCheckedProperty, binding)
                    field = chk
                ElseIf prop.Property.PropertyType.IsEnum Then
                    Dim cb As New ComboBox With {.ItemsSource = [Enum].GetValues(prop.Property.PropertyType)}
                    cb.SetBinding(ComboBox.SelectedItemProperty, binding)
                    field = cb
                Else
                    ' A property without a setter gets a read-only text box.
                    Dim tb As New TextBox With {.IsReadOnly = Not prop.Property.CanWrite}
                    tb.SetBinding(TextBox.TextProperty, binding)
                    field = tb
                End If
                g.Children.Add(field)
                Return g
            End Function

        End Class

    End Namespace

End Namespace
