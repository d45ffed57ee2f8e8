' Table node for ETL projects that rejects drops and builds its commands from the table's project
' execution options and full identifier name.
Imports ValmeZo
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class NodeTableModelEtl
    Inherits NodeTableModel

    Protected ReadOnly Project As Proyecto

    Public Sub New(table As ITableModel, p As Proyecto)
        MyBase.New(table)
        Project = p
        Me.Dropable = False
        Me.Comandos = Me.CreateDefaultInstructionCommands(table.ProjectExecutionOptions(p), table.Identifier.FullName)
    End Sub

End Class
End Namespace
