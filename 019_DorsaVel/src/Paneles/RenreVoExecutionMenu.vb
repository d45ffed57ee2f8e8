' Puts two buttons on a DevExpress bar item: one runs the query of SqlViewModel again, the other
' shows a text property of that view model in the text panel. The run button is bound to the
' negated IsExecuting of SqlViewModel, so it is enabled only while a view model is set and not
' running. Which property is shown is resolved by name at click time from SqlViewAccessor, SQL by
' default.
Imports System.Windows.Data
Imports DorsaVel.ViewModels

Namespace Paneles

    ''' <summary>
    ''' The commands of the query of SqlViewModel: run it again, and show its text (SqlViewAccessor names the property of
    ''' the view model whose text "Ver consulta" shows: Sql, or RenreVo).
    ''' </summary>
    Public Class RenreVoExecutionMenu
        Inherits DevExpress.Xpf.Bars.BarItem

        Public Shared ReadOnly SqlViewModelProperty As DependencyProperty = DependencyProperty.Register(NameOf(SqlViewModel), GetType(RenreVoExecutionViewModel), GetType(RenreVoExecutionMenu))
        ''' <summary>
        ''' The default value is the name of the SQL property, so the view button shows the SQL text
        ''' unless another name is set.
        ''' </summary>
        Public Shared ReadOnly SqlViewAccessorProperty As DependencyProperty = DependencyProperty.Register(NameOf(SqlViewAccessor), GetType(String), GetType(RenreVoExecutionMenu),
            New FrameworkPropertyMetadata(NameOf(RenreVoExecutionViewModel.SQL)))

        Public Sub New()
            Dim botonEjecutar As New Button With {.Content = "Ejecutar", .Margin = New Thickness(2), .Command = New Comando(Sub(o) Ejecutar())}
            ' When SqlViewModel is Nothing the binding path cannot resolve and FallbackValue keeps
            ' the button disabled.
            botonEjecutar.SetBinding(IsEnabledProperty, New Binding(NameOf(SqlViewModel) & "." & NameOf(RenreVoExecutionViewModel.IsExecuting)) With {.Source = Me, .Converter = Converters.Converter.Not, .FallbackValue = False})
            Dim botonVer As New Button With {.Content = "Ver consulta", .Margin = New Thickness(2), .Command = New Comando(Sub(o) VerConsulta())}
            Dim panel As New StackPanel With {.Orientation = Orientation.Horizontal}
            panel.Children.Add(botonEjecutar)
            panel.Children.Add(botonVer)
            Content = panel
        End Sub

        Public Property SqlViewModel As RenreVoExecutionViewModel
            Get
                Return GetValue(SqlViewModelProperty)
            End Get
            Set(value As RenreVoExecutionViewModel)
                SetValue(SqlViewModelProperty, value)
            End Set
        End Property

        Public Property SqlViewAccessor As String
            Get
                Return GetValue(SqlViewAccessorProperty)
            End Get
            Set(value As String)
                SetValue(SqlViewAccessorProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' A command callback cannot return a Task, hence Async Sub; with no view model nothing
        ''' runs.
        ''' </summary>
        Private Async Sub Ejecutar()
            If SqlViewModel Is Nothing Then Return
            Await SqlViewModel.ExecuteQuery()
        End Sub

        Private Sub VerConsulta()
            If SqlViewModel Is Nothing Then Return
            ' The lookup ignores case, so "sql" or "Sql" both find the SQL property; a Nothing
            ' accessor uses SQL's name.
            Dim prop = GetType(RenreVoExecutionViewModel).GetProperty(If(SqlViewAccessor, NameOf(RenreVoExecutionViewModel.SQL)),
                                                                      Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            ' An unknown property name falls back to the SQL property, and CStr turns its value
            ' into the text shown.
            PanelTexto.Show(CStr(If(prop, GetType(RenreVoExecutionViewModel).GetProperty(NameOf(RenreVoExecutionViewModel.SQL))).GetValue(SqlViewModel)), True)
        End Sub

    End Class

End Namespace
