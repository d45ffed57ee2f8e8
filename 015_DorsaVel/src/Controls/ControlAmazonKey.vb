' A templated control that displays an Amazon key object given through AmazonKey, with ShowKeyName
' available to the template to decide whether the key name is shown. As with the bucket control,
' the shared constructor loads the template from a pack-URI resource dictionary once and registers
' it as the default template for the type.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports ValmeZo.Language
Namespace Controls
Public Class ControlAmazonKey
    Inherits Control

    Public Shared AmazonKeyProperty As DependencyProperty = DependencyProperty.Register("AmazonKey", GetType(IAmazonKey), GetType(ControlAmazonKey))

    ''' <summary>
    ''' ShowKeyName defaults to True, so the key name is shown unless it is turned off.
    ''' </summary>
    Public Shared ShowKeyNameProperty As DependencyProperty = DependencyProperty.Register(
        "ShowKeyName", GetType(Boolean), GetType(ControlAmazonKey), _
        New FrameworkPropertyMetadata(True))

    ' Using a DependencyProperty as the backing store for AmazonKey.  This enables animation, styling, binding, etc...

    Shared Sub New()
        Dim res As ResourceDictionary = New ResourceDictionary() With {
            .Source = New Uri("pack://application:,,,/DorsaVel;component/Themes/ControlAmazonKeyTemplate.xaml", UriKind.Absolute)
        }
        ' The template is looked up by the control's type as key, so the resource dictionary must
        ' hold an entry under that key.
        Control.TemplateProperty.OverrideMetadata(GetType(ControlAmazonKey), New FrameworkPropertyMetadata(res(GetType(ControlAmazonKey))))
    End Sub

    Public Property AmazonKey As IAmazonKey
        Get
            Return GetValue(AmazonKeyProperty)
        End Get
        Set(value As IAmazonKey)
            SetValue(AmazonKeyProperty, value)
        End Set
    End Property

    Public Property ShowKeyName As Boolean
        Get
            ' GetValue returns Object, and VB's implicit conversion turns it into the Boolean
            ' result.
            Return GetValue(ShowKeyNameProperty)
        End Get
        Set
            SetValue(ShowKeyNameProperty, Value)
        End Set
    End Property
End Class
End Namespace
