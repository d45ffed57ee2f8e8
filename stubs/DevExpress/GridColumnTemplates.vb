' Compile-only stand-in for the DevExpress WPF grid, written from the callers (009's main window: its grid takes its
' columns from the selected view's column list through ColumnsSource + ColumnGeneratorTemplate); not the vendor's code.
Imports System.Windows

Namespace DevExpress.Xpf.Grid
    Partial Public Class DataControlBase
        Public Shared ReadOnly ColumnGeneratorTemplateProperty As DependencyProperty = DependencyProperty.Register("ColumnGeneratorTemplate", GetType(DataTemplate), GetType(DataControlBase))
        Public Property ColumnGeneratorTemplate As DataTemplate
            Get
                Return GetValue(ColumnGeneratorTemplateProperty)
            End Get
            Set(value As DataTemplate)
                SetValue(ColumnGeneratorTemplateProperty, value)
            End Set
        End Property
    End Class

    Partial Public Class ColumnBase
        Public Shared ReadOnly CellTemplateProperty As DependencyProperty = DependencyProperty.Register("CellTemplate", GetType(DataTemplate), GetType(ColumnBase))
        Public Property CellTemplate As DataTemplate
            Get
                Return GetValue(CellTemplateProperty)
            End Get
            Set(value As DataTemplate)
                SetValue(CellTemplateProperty, value)
            End Set
        End Property
    End Class
End Namespace
