' A grid row that is hidden and shown through a bindable IsVisible flag. Hiding saves the current
' height and sets the height to Auto, and showing puts the saved height back.
Imports System.Windows.Controls
Imports System.Windows

Namespace Controls
Public Class CollapsableGridRowDefinition
    Inherits RowDefinition

    Public Shared ReadOnly IsVisibleProperty As DependencyProperty = DependencyProperty.Register(
        "IsVisible",
        GetType(Boolean),
        GetType(CollapsableGridRowDefinition),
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
    ''' The height saved at the most recent hide; it is read back when IsVisible turns True.
    ''' </summary>
    Private LastHeight As GridLength

    Private Shared Sub OnIsVisibleChanged(cgcd As CollapsableGridRowDefinition, e As DependencyPropertyChangedEventArgs)
        ' Height is saved only on a True-to-False change. For example, a star-sized row hides to
        ' Auto and later shows again with the same star height.
        If e.OldValue AndAlso Not e.NewValue Then
            cgcd.LastHeight = cgcd.Height
        End If
        cgcd.Height = If(e.NewValue, cgcd.LastHeight, GridLength.Auto)
    End Sub

End Class
End Namespace
