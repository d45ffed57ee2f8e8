' Provides a formula editor dialog that works on expression text and a catalog. The panel sets
' itself as the Model of its DataContext so that bindings reach RenreVo and Catalog. Business
' items sent through RecibirObjeto are inserted into the editor as text, and focus then returns to
' the editor. Show returns the edited text when the dialog is accepted, and the original text
' otherwise.
Imports Alternet.Editor
Imports Alternet.Editor.Wpf
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Controls
Imports Sydadex.Sql
Imports DorsaVel.Controls
Imports DorsaVel.Reports

Namespace RestApi

    Public Class PanelExpressionEditor
        Implements IBusinessItemReceiver

        Public Property RenreVo As String
        Public Property Catalog As ICommonCatalog

        Public Sub New(text As String, cat As ICommonCatalog)
            MyBase.New(Literals.FormulaEditor)
            InitializeComponent()
            Catalog = cat
            RenreVo = text
            ' The anonymous object exposes the panel as Model, so XAML bindings go through Model.
            Me.DataContext = New With {.Model = Me}
            StartSize = New Size(940, 500)
            AcceptIconVisible = False
            CerrarSinPreguntar = True
        End Sub

#Region "Validate"

        ''' <summary>
        ''' Only validates. The parsed expression is thrown away and RenreVo stays text. Empty
        ''' text is accepted without parsing. MyBase.GuardarCambios is not called.
        ''' </summary>
        Public Overrides Function GuardarCambios() As Boolean
            Try
                If Not RenreVo.IsNullOrEmpty Then
                    RenreVo.ToExpression(Catalog)
                End If
                Return True
            Catch ex As Exception
                Box(ex)
                Return False
            End Try
        End Function

#End Region

#Region "Insert Text"

        Public Sub RecibirObjeto(o As ICommonBusinessItem) Implements IBusinessItemReceiver.RecibirObjeto
            ' A duplicate item is inserted by NameWithGuid. Any other item is inserted by its Name
            ' passed through EncorchetaSiToca.
            If o.IsDuplicate Then
                InsertText(o.NameWithGuid)
            Else
                InsertText(o.Name.EncorchetaSiToca)
            End If
        End Sub

        Public Sub InsertText(text As String)
            txtFormula.Source.Insert(text, False)
            ' Focus is queued through the dispatcher at Render priority instead of being called
            ' directly. It therefore runs after the current call has finished.
            Dispatcher.BeginInvoke(
                New Action(Sub()
                    txtFormula.Focus()
                End Sub), System.Windows.Threading.DispatcherPriority.Render)
        End Sub

#End Region

#Region "Show"

        Public Shared Function Show(text As String, cat As ICommonCatalog) As String
            Dim p As New PanelExpressionEditor(text, cat)
            ' For example, Show("A+B") returns "A+B" when the dialog is cancelled, so a caller can
            ' always assign the result.
            If VentanaBase.MostrarVentana(p) Then
                Return p.RenreVo
            Else
                Return text
            End If
        End Function

#End Region

    End Class

End Namespace
