' A grid column that is hidden and shown through a bindable IsVisible flag. Hiding saves the
' current width and sets the width to Auto, and showing puts the saved width back.
Imports System.Windows.Controls
Imports System.Windows

Namespace Controls
Public Class CollapsableGridColumnDefinition
    Inherits ColumnDefinition

    Public Shared ReadOnly IsVisibleProperty As DependencyProperty = DependencyProperty.Register(
        "IsVisible",
        GetType(Boolean),
        GetType(CollapsableGridColumnDefinition),
        New FrameworkPropertyMetadata(True, AddressOf OnIsVisibleChanged)
        )

    Public Property IsVisible As Boolean
        Get
            Return GetValue(IsVisibleProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsVisibleProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The width saved at the most recent hide; it is read back when IsVisible turns True.
    ''' </summary>
    Private LastWidth As GridLength

    Private Shared Sub OnIsVisibleChanged(cgcd As CollapsableGridColumnDefinition, e As DependencyPropertyChangedEventArgs)
        ' Width is saved only on a True-to-False change. For example, a 200-pixel column hides to
        ' Auto and later shows again at 200.
        If e.OldValue AndAlso Not e.NewValue Then
            cgcd.LastWidth = cgcd.Width
        End If
        cgcd.Width = If(e.NewValue, cgcd.LastWidth, GridLength.Auto)
    End Sub

End Class

End Namespace
