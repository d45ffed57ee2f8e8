' Compile-only stand-in for the DevExpress WPF controls, written from the callers (the programs' code and XAML); not the vendor's code.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace DevExpress.Xpf.LayoutControl
    ''' <summary>
    ''' LayoutGroup derives from Panel without measure or arrange overrides, so its children are not
    ''' laid out, and Header, Orientation and View are only stored, unlike the DevExpress layout
    ''' control.
    ''' </summary>
    Public Enum LayoutGroupView
        Group
        GroupBox
        Tabs
    End Enum
    Public Class LayoutGroup
        Inherits Panel
        Public Shared ReadOnly HeaderProperty As DependencyProperty = DependencyProperty.Register("Header", GetType(Object), GetType(LayoutGroup))
        Public Property Header As Object
            Get
                Return GetValue(HeaderProperty)
            End Get
            Set(value As Object)
                SetValue(HeaderProperty, value)
            End Set
        End Property
        Public Shared ReadOnly OrientationProperty As DependencyProperty = DependencyProperty.Register("Orientation", GetType(Orientation), GetType(LayoutGroup))
        Public Property Orientation As Orientation
            Get
                Return GetValue(OrientationProperty)
            End Get
            Set(value As Orientation)
                SetValue(OrientationProperty, value)
            End Set
        End Property
        Public Shared ReadOnly ViewProperty As DependencyProperty = DependencyProperty.Register("View", GetType(LayoutGroupView), GetType(LayoutGroup))
        Public Property View As LayoutGroupView
            Get
                Return GetValue(ViewProperty)
            End Get
            Set(value As LayoutGroupView)
                SetValue(ViewProperty, value)
            End Set
        End Property
    End Class

    Public Class LayoutControl
        Inherits LayoutGroup
    End Class

    Public Class LayoutItem
        Inherits ContentControl
        Public Shared ReadOnly LabelProperty As DependencyProperty = DependencyProperty.Register("Label", GetType(Object), GetType(LayoutItem))
        Public Property Label As Object
            Get
                Return GetValue(LabelProperty)
            End Get
            Set(value As Object)
                SetValue(LabelProperty, value)
            End Set
        End Property
    End Class

    Public Class WrapPanel
        Inherits System.Windows.Controls.WrapPanel
    End Class

End Namespace

