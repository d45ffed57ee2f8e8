' Shows a project table as a diagram node with a context menu built from that table's commands;
' each child is built the same way when the project finds its table, otherwise as a plain table
' diagram node.
Imports ValmeZo
Imports DorsaVel
Imports Sydadex.Etl.View
Imports DevExpress.Xpf.Bars

Namespace Sydadex.Etl
Public Class DiagramNodeTableDiagramEtl
    Inherits DiagramNodeTableDiagram
    Private ReadOnly Property Table As TableStatementInfo
    Private ReadOnly Property Project As Proyecto
    Public Sub New(diagramNode As DiagramNode, table As TableStatementInfo, p As Proyecto)
        MyBase.New(diagramNode)
        _Table = table
        _Project = p
        ' Children are resolved by the text of their table identifier, and the captured project is
        ' passed down so the whole tree shares it.
        ChildrenBuilder = Function(child As DiagramNode)
                              Dim table2 As TableStatementInfo
                              table2 = p.BuscarTabla(child.TableIdentifier.ToString)
                              If table2 IsNot Nothing Then
                                  Return New DiagramNodeTableDiagramEtl(child, table2, p)
                              Else
                                  Return New DiagramNodeTableDiagram(child)
                              End If
                          End Function
        BarManager.SetDXContextMenu(Me, DXFunctions.CrearPopUpMenu(table.Comandos(Me)))
    End Sub
    Public Sub New(table As TableStatementInfo, tableInfo As Common.TableInfo, p As Proyecto)
        Me.New(New DiagramNode(tableInfo, Nothing), table, p)
    End Sub


End Class
End Namespace
