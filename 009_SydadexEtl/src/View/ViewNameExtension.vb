Imports System.Windows.Markup

Namespace Sydadex.Etl.View
''' <summary>
''' The name of a panel's view, "views.view" (`{view:ViewName VistasPanelProyecto, ModelData}`), as the value of the
''' NombreDeVista an element carries.
''' </summary>
Public Class ViewNameExtension
    Inherits MarkupExtension

    Public Sub New(views As String, view As String)
        Me.Views = views
        Me.View = view
    End Sub

    Public Property Views As String
    Public Property View As String

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return $"{Views}.{View}"
    End Function

End Class
End Namespace
