' Shows one job's log in a dialog. The job is wrapped in a ViewModelClon as DataContext, then the
' constructor copies the summary and detailed log texts into two rich text boxes and picks the
' result icon from ResultadoOK.
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Public Class PanelLog

  Inherits PanelBase

  <ModelProperty>
  Public Property FechaInicio As DateTime
  <ModelProperty>
  Public Property FechaFin As DateTime
  <ModelProperty>
  Public Property ResultadoOK As Boolean
  <ModelProperty>
  Public Property RegistroCompleto As String
  <ModelProperty>
  Public Property RegistroDetalladoCompleto As String

  Friend Sub New(job As JobAction)
    MyBase.New(ValmeZo.Language.Literals.Log)
    InitializeComponent()
    Me.DataContext = New ViewModelClon(Of JobAction)(job, Me)

    ' Limpiamos los TextBox
    TextRegistro.Document.Blocks.Clear()
    ' Each text is copied once as a plain Run, so later changes to RegistroCompleto or
    ' RegistroDetalladoCompleto do not reach the documents.
    TextRegistro.Document.Blocks.Add(New System.Windows.Documents.Paragraph(New System.Windows.Documents.Run(RegistroCompleto)))

    TextRegistroDetallado.Document.Blocks.Clear()
    TextRegistroDetallado.Document.Blocks.Add(New System.Windows.Documents.Paragraph(New System.Windows.Documents.Run(RegistroDetalladoCompleto)))

    ImgResultado.Source = If(ResultadoOK, ImagenesEtl.Check, ImagenesEtl.IcoDelete)
    MyBase.AcceptIconVisible = False
    MyBase.BtnAceptarSoloCierra = True
    MyBase.MostrarBtnCancelar = False
  End Sub

  Public ReadOnly Property DuracionEnSegundos As Double
    Get
      ' Example: a start of 10:00:00 and an end of 10:01:30 give 90; an end earlier than the start
      ' gives a negative value.
      Dim span = FechaFin.Subtract(FechaInicio)
      Return span.TotalSeconds
    End Get
  End Property

End Class
End Namespace
