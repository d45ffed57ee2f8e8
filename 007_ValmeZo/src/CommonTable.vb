Imports Sydadex.Sql

Public Class CommonTable
    Implements ICommonTable, ITableModel

    Sub New()
    End Sub

    Sub New(schema$, table$)
        Me.TableName = $"{schema.EncorchetaSiToca}.{table.EncorchetaSiToca}"
    End Sub

    ''' <summary>
    ''' These collections default to empty arrays so callers can enumerate them without a null
    ''' check. Indexes and OrderColumns have no default.
    ''' </summary>
    Property ForeignKeys As IEnumerable(Of IForeignKey) = {}
    Property Indexes As IEnumerable(Of TableIndex)
    Overridable Property TableAlias$ Implements ITableModel.TableAlias
        Get
            ' With no alias set, the default is the last dotted part of TableName, splitting only
            ' on dots outside brackets. With TableName also Nothing, the stored value is returned
            ' as is.
            If _TableAlias.IsNullOrEmpty And TableName IsNot Nothing Then
                Return TableName.DividePorPuntosConsiderandoCorchetes.Last
            End If
            Return _TableAlias
        End Get
        Set(value As String)
            _TableAlias = value
        End Set
    End Property
    Private _TableAlias$
    Property TableName$ Implements ITableModel.TableName
    Property Subquery As ISydadexConsulta Implements ITableModel.Subquery
    Property PkColumns As IEnumerable(Of String) = {}
    Property IsTimeTable As Boolean
    Property YearColumn$
    Property QuarterColumn$
    Property MonthColumn$
    Property OrderColumns As IEnumerable(Of String)
    Property DetailTableAlias As String
    Property AdditionalTables As IEnumerable(Of String) = {}
    Property RowsCount As Integer 'cantidad aproximada de registros; es la que figura en los catálogos de motores
    Property WhereClause As IExpression
    Overridable Property TableColumns As IEnumerable(Of ITableColumn) Implements ITableModel.TableColumns
    Overridable Property Catalog As ICatalog Implements ITableModel.Catalog
    Property Diagram As Sql.IDiagram
    Property Materialize As Boolean
    Property IsView As Boolean Implements ITableModel.IsView
    Property RenreVoView As ISydadexConsulta
    Public ReadOnly Property HasAlias As Boolean
        Get
            ' TableAlias falls back to a name taken from TableName, so this compares against the
            ' table's identifier name. A null alias always gives False.
            Return (TableAlias IsNot Nothing) AndAlso TableAlias <> TableName?.ToIdentifier.Name
        End Get
    End Property
    Property SecurityJoin As IJoin

    Public ReadOnly Property Identifier As IIdentifier Implements Sql.ICompareValue.Identifier
        Get
            Return TableAlias?.ToIdentifier
        End Get
    End Property

    Public ReadOnly Property Joins As IEnumerable(Of IJoinModel) Implements ICommonTable.Joins
        Get
            ' This returns Nothing, not an empty sequence, when Catalog is Nothing. Each read
            ' builds new JoinModel wrappers.
            Return Catalog?.JoinsFrom(Me).EmptyIfNull.Select(
                Function(j) New JoinModel(j)
            )
        End Get
    End Property

    Public ReadOnly Property Columns As IEnumerable(Of ICommonTableColumn) Implements ICommonTable.Columns
        Get
            Return TableColumns
        End Get
    End Property

    Public ReadOnly Property SelectAllSql As String
        Get
            ' Subquery tables return the subquery's own SQL, and TableColumns is ignored.
            If Me.IsSubquery Then Return Subquery.RenreVo
            Dim columnSqls As New List(Of String)
            ' Apart from subqueries, TableColumns must be set, because For Each over Nothing
            ' throws.
            For Each item In Me.TableColumns
                ' Calculated columns emit their expression with an AS alias so the result column
                ' keeps the column's name. Stored columns emit only the name.
                If item.IsCalculatedColumn Then
                    columnSqls.Add($"{item.Expression.RenreVo} AS {item.Name.EncorchetaSiToca}")
                Else
                    columnSqls.Add($"{item.Name.EncorchetaSiToca}")
                End If
            Next
            Dim s As New Text.StringBuilder
            s.AppendLine("SELECT")
            s.AppendLine(columnSqls.JoinCommaLines.Tabulado)
            ' FROM uses TableName, never TableAlias.
            s.AppendLine($"FROM {TableName.ToIdentifier.FullName}".NoTranslate)
            Return s.ToString
        End Get
    End Property

    Property AllowGrainExpansion As Boolean
End Class

<SerializationPriority(SerializationPriorities.First)>
Public Class CommonTableColumn
    Implements ICommonTableColumn

    Sub New()
    End Sub

    Property DataType As String Implements ITableColumn.DataType, ICommonTableColumn.DataType
    Property Table As ITable Implements ITableColumn.Table
    Overridable Property Name As String Implements ITableColumn.Name, ICommonTableColumn.Name
    Overridable Property Guid As String Implements ISchemaElement.Guid
    Property IsNullable As Boolean Implements ICommonTableColumn.IsNullable
    Property IsIdentity As Boolean Implements ICommonTableColumn.IsIdentity
    Property IsPk As Boolean Implements ICommonTableColumn.IsPk
    Overridable Property Expression As IExpression Implements ITableColumn.Expression
End Class


Public Class FontProperties
    Implements IFontProperties
    Public Const NormalTickness As Double = 1.25
    Public Const ThickTickness As Double = 3
    Public Shared ReadOnly LongDashDashes As IEnumerable(Of Double) = {10, 10}
    Public Property AllCapitals As Boolean Implements IFontProperties.AllCapitals
    Public Property ForegroundColor As NamedColor Implements IFontProperties.ForegroundColor
    Public Property FontSize As Double? Implements IFontProperties.FontSize
    Public Property Subscript As Boolean Implements IFontProperties.Subscript
    Public Property Superscript As Boolean Implements IFontProperties.Superscript
    Public Property IsBold As Boolean Implements IFontProperties.IsBold
    Public Property IsItalic As Boolean Implements IFontProperties.IsItalic
    Public Property FontName As String Implements IFontProperties.FontName
    Public Property UnderlineType As UnderlineTypes = UnderlineTypes.None Implements IFontProperties.UnderlineType
    Public Property UnderlineColor As NamedColor Implements IFontProperties.UnderlineColor

    Public Property StrikeoutType As StrikeoutTypes = StrikeoutTypes.None Implements IFontProperties.StrikeoutType

    Public Function IsEmpty() As Boolean
        ' This is True only when every font setting is at its default. A FontSize of zero still
        ' counts as set.
        Return (Not AllCapitals) AndAlso (Not IsBold) AndAlso (Not IsItalic) _
            AndAlso (ForegroundColor Is Nothing) AndAlso FontName.IsNullOrEmpty AndAlso (Not FontSize.HasValue) AndAlso
                Me.UnderlineType = UnderlineTypes.None AndAlso UnderlineColor Is Nothing AndAlso Me.StrikeoutType = StrikeoutTypes.None AndAlso (Not Subscript) AndAlso
                Not Superscript
    End Function
End Class
