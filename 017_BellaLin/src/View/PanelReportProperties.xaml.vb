' Shows a properties dialog for a report, exposing its name and its two icon sizes as model
' properties bound to the report. Saving is refused until a non-blank name is given.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace BellaLin.View
Partial Public Class PanelReportProperties
    Inherits PanelBase

    <ModelProperty>
    Public Shadows Property Name As String

    <ModelProperty>
    Public Property Icon16 As IImageBytes

    <ModelProperty>
    Public Property Icon32 As IImageBytes

    Sub New(panelReport As Report)
        MyBase.New(Common.Language.Literals.ReportProperties, "report-properties")

        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()
        IsHeightSizable = False
        AcceptIconVisible = False
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Call EstablecerViewModel(panelReport, False)
    End Sub

    Shared Function Show(report As Report) As Boolean
        Return VentanaBase.MostrarVentana(New PanelReportProperties(report))
    End Function


    Public Overrides Function GuardarCambios() As Boolean
        ' Whitespace counts as blank here, so a name of spaces is rejected before the base save
        ' runs.
        If String.IsNullOrWhiteSpace(Name) Then
            Call Common.UserInteraction.Box(Common.Language.Literals.YouMustChooseTheNameOfTheReport)
            Return False
        End If
        Return MyBase.GuardarCambios()
    End Function
End Class
End Namespace
