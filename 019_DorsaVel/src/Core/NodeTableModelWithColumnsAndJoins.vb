''' <summary>
''' The tree node of a table of a data model that opens into its columns and then its joins (the table each join
''' points at, by name). Project is the project the table is in.
''' </summary>
Public Class NodeTableModelWithColumnsAndJoins
    Inherits NodeTableModel

    Public Sub New(table As ITableModel, project As IEtlProject)
        MyBase.New(table)
        Me.Project = project
        ObtenedorHijos = Function(n) Table.Columns.EmptyIfNull.Cast(Of Object).Concat(Table.Joins.EmptyIfNull).ToList
        ConstructorNodos = Function(o) If(TypeOf o Is ICommonTableColumn, New NodeTableColumn(DirectCast(o, ICommonTableColumn)), NodoJoin(DirectCast(o, IJoinModel)))
        AutoExpandir = True
    End Sub

    Public ReadOnly Property Project As IEtlProject

    Private Shared Function NodoJoin(join As IJoinModel) As Nodo
        Return New Nodo With {.Texto = join.ParentName, .Icono = Recursos.BitmapImage("/Resources/img/16x16/link.png"), .MostrarComoPadre = False}
    End Function

End Class
