' Provides the sheet-properties dialog for a sheet's name, propagation mode and image. Saving is
' refused while the name is blank.
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace BellaLin.View
Public Class PanelPropiedadesHoja
    Inherits PanelBase

    <ModelProperty()>
    Public Property Name As String

    <ModelProperty()>
    Public Property PropagationMode As PropagationMode

    <ModelProperty()>
    Public Property Image As IImageBytes

    Public Sub New(hoja As Sheet)
        MyBase.New(Literals.SheetProperties, "sheet-properties")
        InitializeComponent()
        ' The combo box is filled with every PropagationMode value before the view model is set
        ' from the sheet.
        cbModoPropagacion.ItemsSource = EnumItem(Of PropagationMode).GetValues()
        EstablecerViewModel(hoja)
        IsHeightSizable = False
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' A name that is Nothing or empty blocks the save. A name made only of spaces passes this
        ' check.
        If String.IsNullOrEmpty(Name) Then
            UserInteraction.Box(Literals.ThePanelNameCannotBeLeftBlank)
            Return False
        Else
            Return MyBase.GuardarCambios()
        End If
    End Function
End Class
End Namespace
