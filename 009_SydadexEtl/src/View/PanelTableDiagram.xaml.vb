' Shows a diagram rooted at one table. The first Show asks an execution handler built from the
' options for the table's info and returns silently when none is found. The second wraps the
' table, database and table info in a DiagramNodeTableModelEtl. The last opens the panel, which
' adds the node, expands it and refreshes the diagram view.
Imports ValmeZo
Imports ValmeZo.Language
Imports DorsaVel
Imports DorsaVel.Controls
Imports DorsaVel.Paneles
Imports System.Windows

Namespace Sydadex.Etl.View
Public Class PanelTableDiagram
    Inherits PanelBase

    Property RootNode As DiagramNodeTableModel

    Sub New(node As DiagramNodeTableModel)
        MyBase.New(Literals.Diagram)
        InitializeComponent()
        Me.RootNode = node
        ' The diagram shows the root node (the table), expanded.
        If node IsNot Nothing Then
            diagram.AddNodo(node)
            node.Expandir()
            diagram.UpdateDiagramView()
        End If
        StartSize = New Size(935, 580)
        AcceptIconVisible = False
        MostrarBtnCancelar = False
        DataContext = New Clon(Me)
    End Sub


    Shared Sub Show(table As TableStatementInfo, executionOptions As ProjectExecutionOptions)
        Dim dbHandler = executionOptions.CreateExecutionHandler
        Dim tableInfo = dbHandler.TryGetTableInfo(table)
        If tableInfo IsNot Nothing Then
            ' The database info is fetched only after the table info was found.
            Dim dbInfo = dbHandler.GetDbInfo
            Show(table, dbInfo, tableInfo, executionOptions)
        End If
    End Sub

    Shared Sub Show(table As TableStatementInfo, dbInfo As DbInfo, tableInfo As TableInfo, executionOptions As ProjectExecutionOptions)
        Show(New DiagramNodeTableModelEtl(table, dbInfo, tableInfo, executionOptions), executionOptions.Project)
    End Sub

    Shared Sub Show(node As DiagramNodeTableModel, p As Proyecto)
        Call New PanelTableDiagram(node).ShowDialog()
    End Sub

End Class
End Namespace
