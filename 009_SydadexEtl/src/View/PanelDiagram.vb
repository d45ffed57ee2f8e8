Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
''' <summary>
''' The "show diagram" window of a statement (EditorSqlTelviZo, ExtensionesDeInstruccion): the tables and joins of
''' its query in an <see cref="InstructionDiagram"/>, each node with the project's statement commands. A statement that
''' is no query has no diagram, and the window is empty.
''' </summary>
Public Class PanelDiagram
    Inherits PanelBase

    Public Sub New(statement As IStatement, project As Proyecto)
        MyBase.New(Literals.ShowDiagram)
        StartSize = New Size(935, 580)
        AcceptIconVisible = False
        MostrarBtnCancelar = False
        Items.Add(New InstructionDiagram With {.Project = project,
                                               .SqlDiagram = CoreModule.Try(Function() Sql.ExtensionesDeCronoConsulta.Diagram(statement), Nothing)})
    End Sub

End Class
End Namespace
