Namespace Sydadex.Etl.View
Partial Public Class RibbonAccionesEjectuarApiService
    Inherits TabCustomRibbonBase

    ''' <summary>
    ''' The base gets the tab first. The data context is refreshed after InitializeComponent.
    ''' </summary>
    Public Sub New(tab As TabBase)
        MyBase.New(tab)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ActualizarDataContext()
    End Sub

End Class
End Namespace
