Imports System.IO
Imports System.Windows
Imports System.Windows.Data
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' A data model (a bulk job's tables, a database schema, a serialized model) in its diagram. A bulk
    ''' job opened from its file is written back to that file when the panel is accepted.
    ''' </summary>
    Public Class PanelDataModelDiagram
        Inherits PanelBase

        Private ReadOnly File As FileInfo
        Private ReadOnly Model As IDataModel

        Private Sub New(model As IDataModel, file As FileInfo, project As Proyecto)
            MyBase.New(Literals.DataModel)
            Me.Model = model
            Me.File = file
            StartSize = New Size(935, 580)
            AcceptIconVisible = False
            ' Without a file there is nothing to save: the panel only shows the model.
            MostrarBtnCancelar = file IsNot Nothing
            BtnAceptarSoloCierra = file Is Nothing
            Dim diagram As New DataModelDiagramControl With {.Project = project, .DataModel = model}
            ' The control allows its selection to be read only (OneWayToSource).
            diagram.SetBinding(DataModelDiagramControl.SelectedItemProperty, New Binding(NameOf(SelectedTable)) With {.Source = Me, .Mode = BindingMode.OneWayToSource})
            Items.Add(diagram)
        End Sub

        ''' <summary>
        ''' The table selected in the diagram.
        ''' </summary>
        Public Property SelectedTable As ITableModel

        Public Overrides Function GuardarCambios() As Boolean
            If File IsNot Nothing Then File.WriteText(Model.SydadexSerialize)
            Return True
        End Function

        Public Shared Sub Show(model As IDataModel, project As Proyecto)
            VentanaBase.MostrarVentana(New PanelDataModelDiagram(model, Nothing, project))
        End Sub

        ''' <summary>
        ''' Edits the tables of a bulk job; True when accepted, and then the job is written to the file.
        ''' </summary>
        Public Shared Function Show(job As BulkAction, file As FileInfo, project As Proyecto) As Boolean
            Return VentanaBase.MostrarVentana(New PanelDataModelDiagram(job, file, project))
        End Function

    End Class

End Namespace
