' Presents a cube query as a table. The constructor derives the qualified name and alias, and
' every other member is plain storage filled in by callers.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Public Class CubeTable
    Implements ITable

    Public Sub New(cube As Cube, query As IAtomicQuery)
        ' A schema "dw" and a query "Sales" give the name "dw.Sales" and the alias "Sales".
        Me.TableName = $"{cube.DataBaseSchema}.{query.Name}"
        Me.TableAlias = query.Name
    End Sub

    Public Property AdditionalTables As IEnumerable(Of String) Implements ITable.AdditionalTables

    Public Property DetailTableAlias As String Implements ITable.DetailTableAlias

    Public Property IsTimeTable As Boolean Implements ITable.IsTimeTable

    Public Property MonthColumn As String Implements ITable.MonthColumn

    Public Property OrderColumns As IEnumerable(Of String) Implements ITable.OrderColumns

    Public Property PkColumns As IEnumerable(Of String) Implements ITable.PkColumns

    Public Property QuarterColumn As String Implements ITable.QuarterColumn

    Public Property RowsCount As Integer Implements ITable.RowsCount

    Public Property Subquery As Sql.ISydadexConsulta Implements ITable.Subquery

    Public Property TableAlias As String Implements ITable.TableAlias

    Public Property TableColumns As IEnumerable(Of Sql.ITableColumn) Implements ITable.TableColumns

    Public Property TableName As String Implements ITable.TableName

    Public Property WhereClause As Sql.IExpression Implements ITable.WhereClause

    Public Property YearColumn As String Implements ITable.YearColumn

    Public Property Catalog As Sql.ICatalog Implements ITable.Catalog

    Public Property Diagram As Sql.IDiagram Implements ITable.Diagram

    Public Property Materialize As Boolean Implements ITable.Materialize

    Public Property SecurityJoin As Sql.IJoin Implements ITable.SecurityJoin

    ''' <summary>
    ''' This member is not part of ITable, so code holding only the interface cannot reach it.
    ''' </summary>
    Public Property AllowGrainExpansion As Boolean
End Class
