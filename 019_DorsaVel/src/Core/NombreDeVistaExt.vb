''' <summary>
''' The attached property NombreDeVista: the name of the view (of its panel) an element belongs to.
''' </summary>
Public Class NombreDeVistaExt

    Public Shared ReadOnly NombreDeVistaProperty As DependencyProperty = DependencyProperty.RegisterAttached("NombreDeVista", GetType(Object), GetType(NombreDeVistaExt),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.Inherits))

    Public Shared Function GetNombreDeVista(d As DependencyObject) As Object
        Return d.GetValue(NombreDeVistaProperty)
    End Function

    Public Shared Sub SetNombreDeVista(d As DependencyObject, value As Object)
        d.SetValue(NombreDeVistaProperty, value)
    End Sub

End Class
