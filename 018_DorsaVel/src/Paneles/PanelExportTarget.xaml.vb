' Opens a dialog for one export target and returns it wrapped in a PanelResult, with a cancelled
' result when the dialog is not accepted. A target can be created from a type or edited from an
' existing one; both paths meet in ShowInternal.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql

Namespace Paneles
    Partial Public Class PanelExportTarget
        Inherits PanelBase

        ReadOnly Property Target As ExportTarget
        Private Sub New(editedTarget As ExportTarget)
            MyBase.New(Common.Language.Literals.BbddTarget)
            InitializeComponent()
            Me._Target = editedTarget
            StartSize = New Size(MinWidth, MinHeight)
            MostrarBtnCancelar = True
            AcceptIconVisible = False
            DataContext = New Clon(Me)
        End Sub

        Public Shared Function Show(targetType As Type) As PanelResult(Of ExportTarget)
            ' A type that does not derive from ExportTarget returns a cancelled result without
            ' showing any window.
            If targetType.InheritsOrImplements(GetType(ExportTarget)) Then
                Dim newTarget = CType(targetType.Create(Nothing), ExportTarget)
                Return ShowInternal(newTarget)
            Else
                Return PanelResult(Of ExportTarget).Cancelled()
            End If
        End Function

        Public Shared Function Show(target As ExportTarget) As PanelResult(Of ExportTarget)
            ' The dialog edits the result of CronoClone, and that object is what is returned on
            ' accept.
            Return ShowInternal(target.CronoClone)
        End Function

        Private Shared Function ShowInternal(editedTarget As ExportTarget) As PanelResult(Of ExportTarget)
            If ExtensionesDePanelBase.ShowDialog(New PanelExportTarget(editedTarget)) Then
                Return New PanelResult(Of ExportTarget)(editedTarget, True)
            Else
                Return PanelResult(Of ExportTarget).Cancelled()
            End If
        End Function

    End Class
End Namespace
