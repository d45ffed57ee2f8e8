' Edits a project's report list in a dialog. The constructor fills a separate observable
' collection, GuardarCambios writes it back to the project, and Show saves the project only when
' the dialog returns true.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports System.Collections.ObjectModel
Imports ValmeZo.Language

Namespace Sydadex.Etl.View
Public Class PanelReportsManagement
    Inherits PanelBase

    Public ReadOnly Property Reports As ObservableCollection(Of EtlReport)
    Public ReadOnly Property Project As Proyecto

    Sub New(project As Proyecto)
        MyBase.New(Literals.ReportManager)
        InitializeComponent()
        _Project = project
        ' A null report list loads as empty. The items pass through SydadexClone into a new
        ' collection, so edits stay off project.Reports until GuardarCambios runs.
        _Reports = New ObservableCollection(Of EtlReport)(project.Reports.EmptyIfNull.SydadexClone.Cast(Of EtlReport))
        DataContext = New Clon(Me)
        StartSize = New Size(420, 500)
        AcceptIconVisible = False
        MostrarBtnCancelar = False
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' An empty list goes back through NullIfEmpty, the reverse of the EmptyIfNull used on
        ' load.
        Project.Reports = Reports.NullIfEmpty
        Return True
    End Function


    Shared Function Show(project As Proyecto) As Boolean
        If New PanelReportsManagement(project).ShowDialog Then
            project.TrySave
            Return True
        Else
            Return False
        End If
    End Function
End Class
End Namespace
