' A lookless WPF control whose command, image, caption and description are dependency properties,
' so each can be bound or styled. The constructor loads a XAML resource dictionary and takes the
' control's template from it. The template is expected to present these four properties.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Namespace Sydadex.Etl.View


    Public Class BigButtonWithDescription
        Inherits Control

        ''' <summary>
        ''' All four are registered without metadata, so each defaults to Nothing and no change
        ''' callbacks run.
        ''' </summary>
        Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register("Command", GetType(ICommand), GetType(BigButtonWithDescription))
        Public Shared ReadOnly ImageSourceProperty As DependencyProperty = DependencyProperty.Register("ImageSource", GetType(ImageSource), GetType(BigButtonWithDescription))
        Public Shared ReadOnly CaptionProperty As DependencyProperty = DependencyProperty.Register("Caption", GetType(String), GetType(BigButtonWithDescription))
        Public Shared ReadOnly DescriptionProperty As DependencyProperty = DependencyProperty.Register("Description", GetType(String), GetType(BigButtonWithDescription))

        ''' <summary>
        ''' These wrappers only forward to GetValue and SetValue. Bindings and styles write the
        ''' dependency property directly, so logic added to a setter here would not run for bound
        ''' values.
        ''' </summary>
        Public Property Command As ICommand
            Get
                Return GetValue(CommandProperty)
            End Get
            Set(value As ICommand)
                SetValue(CommandProperty, value)
            End Set
        End Property
        Public Property ImageSource As ImageSource
            Get
                Return GetValue(ImageSourceProperty)
            End Get
            Set(value As ImageSource)
                SetValue(ImageSourceProperty, value)
            End Set
        End Property


        Public Property Caption As String
            Get
                Return GetValue(CaptionProperty)
            End Get
            Set(value As String)
                SetValue(CaptionProperty, value)
            End Set
        End Property

        Public Property Description As String
            Get
                Return GetValue(DescriptionProperty)
            End Get
            Set(value As String)
                SetValue(DescriptionProperty, value)
            End Set
        End Property
        Public Sub New()
            MyBase.New
            ' A new dictionary is created for each instance, so the XAML is loaded again for every
            ' button built.
            Dim sr As New ResourceDictionary()
            ' The pack URI names the TelviZo assembly and the theme path. Renaming either makes
            ' construction fail. The dictionary must hold the template keyed by this type.
            sr.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/BigButtonWithDescriptionTemplate.xaml", UriKind.Absolute)
            ' The dictionary is indexed by the Type object, so the template must be keyed by type
            ' and not by a string. A missing key yields Nothing, and the control then has no
            ' template.
            Template = sr(GetType(BigButtonWithDescription))
        End Sub
    End Class
End Namespace
