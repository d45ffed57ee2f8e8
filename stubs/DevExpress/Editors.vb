' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace DevExpress.Xpf.Editors
    ''' <summary>
    ''' Imitates the DevExpress editors with plain dependency properties that only store their
    ''' values, with no coercion, change callbacks or events. So EditValue, Text, Password,
    ''' IsChecked and SelectedItem never update one another, as they do in the DevExpress editors.
    ''' </summary>
    Public Class BaseEdit
        Inherits Control
        ''' <summary>
        ''' This is registered without metadata, so a binding on EditValue is one-way by default in
        ''' this stub, whereas DevExpress editors write edits back to the source by default.
        ''' </summary>
        Public Shared ReadOnly EditValueProperty As DependencyProperty = DependencyProperty.Register("EditValue", GetType(Object), GetType(BaseEdit))
        Public Property EditValue As Object
            Get
                Return GetValue(EditValueProperty)
            End Get
            Set(value As Object)
                SetValue(EditValueProperty, value)
            End Set
        End Property
        Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register("IsReadOnly", GetType(Boolean), GetType(BaseEdit))
        Public Property IsReadOnly As Boolean
            Get
                Return GetValue(IsReadOnlyProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsReadOnlyProperty, value)
            End Set
        End Property
    End Class

    Public Class TextEditBase
        Inherits BaseEdit
        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(TextEditBase))
        Public Property Text As String
            Get
                Return GetValue(TextProperty)
            End Get
            Set(value As String)
                SetValue(TextProperty, value)
            End Set
        End Property
    End Class

    Public Class TextEdit
        Inherits TextEditBase
    End Class

    Public Class ButtonEdit
        Inherits TextEdit
    End Class

    Public Class PasswordBoxEdit
        Inherits TextEdit
        Public Shared ReadOnly PasswordProperty As DependencyProperty = DependencyProperty.Register("Password", GetType(String), GetType(PasswordBoxEdit))
        Public Property Password As String
            Get
                Return GetValue(PasswordProperty)
            End Get
            Set(value As String)
                SetValue(PasswordProperty, value)
            End Set
        End Property
    End Class

    Public Class LookUpEditBase
        Inherits ButtonEdit
        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Object), GetType(LookUpEditBase))
        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property
        Public Shared ReadOnly DisplayMemberProperty As DependencyProperty = DependencyProperty.Register("DisplayMember", GetType(String), GetType(LookUpEditBase))
        Public Property DisplayMember As String
            Get
                Return GetValue(DisplayMemberProperty)
            End Get
            Set(value As String)
                SetValue(DisplayMemberProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ValueMemberProperty As DependencyProperty = DependencyProperty.Register("ValueMember", GetType(String), GetType(LookUpEditBase))
        Public Property ValueMember As String
            Get
                Return GetValue(ValueMemberProperty)
            End Get
            Set(value As String)
                SetValue(ValueMemberProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(Object), GetType(LookUpEditBase))
        Public Property SelectedItem As Object
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' With no metadata this defaults to False here, while DevExpress lookup editors let the
        ''' user type text unless this is turned off.
        ''' </summary>
        Public Shared ReadOnly IsTextEditableProperty As DependencyProperty = DependencyProperty.Register("IsTextEditable", GetType(Boolean), GetType(LookUpEditBase))
        Public Property IsTextEditable As Boolean
            Get
                Return GetValue(IsTextEditableProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsTextEditableProperty, value)
            End Set
        End Property
    End Class

    Public Class ComboBoxEdit
        Inherits LookUpEditBase
    End Class

    Public Class CheckEdit
        Inherits BaseEdit
        Public Shared ReadOnly ContentProperty As DependencyProperty = DependencyProperty.Register("Content", GetType(Object), GetType(CheckEdit))
        Public Property Content As Object
            Get
                Return GetValue(ContentProperty)
            End Get
            Set(value As Object)
                SetValue(ContentProperty, value)
            End Set
        End Property
        Public Shared ReadOnly IsCheckedProperty As DependencyProperty = DependencyProperty.Register("IsChecked", GetType(Nullable(Of Boolean)), GetType(CheckEdit))
        Public Property IsChecked As Nullable(Of Boolean)
            Get
                Return GetValue(IsCheckedProperty)
            End Get
            Set(value As Nullable(Of Boolean))
                SetValue(IsCheckedProperty, value)
            End Set
        End Property
    End Class

    Public Class ListBoxEdit
        Inherits BaseEdit
        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Object), GetType(ListBoxEdit))
        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(Object), GetType(ListBoxEdit))
        Public Property SelectedItem As Object
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property
        ''' <summary>
        ''' A plain list that nothing fills. Selecting items never adds to it, and
        ''' AllowMultipleSelection changes nothing, unlike the DevExpress list box.
        ''' </summary>
        Public ReadOnly Property SelectedItems As List(Of Object) = New List(Of Object)
        Public Shared ReadOnly DisplayMemberProperty As DependencyProperty = DependencyProperty.Register("DisplayMember", GetType(String), GetType(ListBoxEdit))
        Public Property DisplayMember As String
            Get
                Return GetValue(DisplayMemberProperty)
            End Get
            Set(value As String)
                SetValue(DisplayMemberProperty, value)
            End Set
        End Property
        Public Shared ReadOnly AllowMultipleSelectionProperty As DependencyProperty = DependencyProperty.Register("AllowMultipleSelection", GetType(Boolean), GetType(ListBoxEdit))
        Public Property AllowMultipleSelection As Boolean
            Get
                Return GetValue(AllowMultipleSelectionProperty)
            End Get
            Set(value As Boolean)
                SetValue(AllowMultipleSelectionProperty, value)
            End Set
        End Property
    End Class

    Public Class LabelControl
        Inherits Label
    End Class

    ''' <summary>Markup extension: the values of an enum as items.</summary>
    Public Class EnumItemsSource
        Inherits MarkupExtension
        Public Property EnumType As Type
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return If(EnumType Is Nothing, Array.Empty(Of Object)(), [Enum].GetValues(EnumType))
        End Function
    End Class

End Namespace

