' A ribbon page group that exposes PanelType as a dependency property, so the group's XAML content
' can bind to it.
Imports System.Windows
Imports ValmeZo
Imports DevExpress.Xpf.Ribbon


Namespace BellaLin.View

Partial Public Class RibbonPageGroupPanelTypeSelector
    Inherits RibbonPageGroup

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Registered without metadata, so the default is PanelType's default value and no change
    ''' callback runs when the value changes.
    ''' </summary>
    Public Shared ReadOnly PanelTypeProperty As DependencyProperty = DependencyProperty.Register("PanelType", GetType(PanelType), GetType(RibbonPageGroupPanelTypeSelector))

    Public Property PanelType As PanelType
        Get
            Return CType(GetValue(PanelTypeProperty), PanelType)
        End Get
        Set(ByVal value As PanelType)
            SetValue(PanelTypeProperty, value)
        End Set
    End Property

End Class

End Namespace
