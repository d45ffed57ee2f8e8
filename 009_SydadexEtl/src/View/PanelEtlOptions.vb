' Edits a set of ETL options in a fixed-size dialog and returns them. The panel works on the
' result of SydadexClone of the given options. Show returns that edited object only when the
' window reports acceptance; otherwise it returns the object it was passed. GuardarCambios allows
' closing only when CheckFields reports OK.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Partial Public Class PanelEtlOptions : Inherits PanelBase

    Public ReadOnly Property EtlOptions As IEtlOptions
    Public Sub New(etlOptions As IEtlOptions)
        MyBase.New(Common.Language.Literals.EtlOptions)
        Me.InitializeComponent()
        Me._EtlOptions = etlOptions.SydadexClone()
        Me.StartSize = New Size(Me.MinWidth, Me.MinHeight)
        Me.IsHeightSizable = False
        Me.IsWidthSizable = False
        Me.AcceptIconVisible = False
        Me.DataContext = New Clon(Me)
    End Sub

    Public Shared Function Show(etlOptions As IEtlOptions) As IEtlOptions
        Dim view = New PanelEtlOptions(etlOptions)
        ' On cancel the caller gets back its original object, untouched by edits made to the
        ' panel's clone.
        If VentanaBase.MostrarVentana(view) Then Return view.EtlOptions Else Return etlOptions
    End Function

    Public Overrides Function GuardarCambios() As Boolean
        ' Any non-OK style, warnings included, is shown and keeps the changes from being accepted.
        Dim r = EtlOptions.CheckFields()
        If r.Style <> MessageStyle.OK Then
            Box(r)
            Return False
        End If
        Return True
    End Function

End Class
End Namespace
