' A templated control that exposes an IEtlOptions object for its template to bind to. Its
' appearance comes from a template in a XAML resource dictionary. ClearDateCommand lets the
' template empty a date editor passed as the command parameter.
Imports System.Windows
Imports System.Windows.Controls
Imports TelviZoModels
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DevExpress.Xpf.Editors

Namespace Sydadex.Etl.View

    Public Class EtlOptionsControl
        Inherits Control

        ''' <summary>
        ''' Runs once per type: the entry keyed by this type in the dictionary at the pack URI
        ''' becomes the default Template for every instance.
        ''' </summary>
        Shared Sub New()
            Dim Style = New ResourceDictionary With {.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/EtlOptionsControlTemplate.xaml", UriKind.Absolute)}
            TemplateProperty.OverrideMetadata(GetType(EtlOptionsControl), New FrameworkPropertyMetadata(Style(GetType(EtlOptionsControl))))
        End Sub

        Public Shared ReadOnly EtlOptionsProperty As DependencyProperty = DependencyProperty.Register(
            "EtlOptions",
            GetType(IEtlOptions),
            GetType(EtlOptionsControl))

        Public Property EtlOptions As IEtlOptions
            Get
                Return GetValue(EtlOptionsProperty)
            End Get

            Set(value As IEtlOptions)
                SetValue(EtlOptionsProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The parameter is cast to TextEdit, so the template must pass the editor itself as
        ''' CommandParameter; setting EditValue to Nothing clears its value.
        ''' </summary>
        Private _ClearDateCommand As New Comando(Sub(o) ClearDate(CType(o, TextEdit)))
        Public ReadOnly Property ClearDateCommand As Comando
            Get
                Return _ClearDateCommand
            End Get

        End Property

        Private Sub ClearDate(textBox As TextEdit)
            textBox.EditValue = Nothing
        End Sub
    End Class

End Namespace
