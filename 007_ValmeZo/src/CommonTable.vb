' Describes catalog tables and their columns, and carries a set of font formatting options.
' CommonTable holds a table's name, alias, primary key, time columns and links to a catalog and
' diagram, and builds derived values from them: a display alias, identifier, join models, key
' columns and a plain SELECT statement. It also serves as an ITableModel, whose source and target
' names both map onto TableName, and whose columns map onto TableColumns. CommonTableColumn is the
' plain column record those tables hold. FontProperties collects text styling, and IsEmpty reports
' whether any styling is set.
Imports Sydadex.Sql

Public Class CommonTable
    Implements ICommonTable, ITableModel

    Sub New()
    End Sub

    ''' <summary>
    ''' TableName is built by applying EncorchetaSiToca to each part and joining them with a dot; no
    ''' alias is stored, so TableAlias will be derived from this name.
    ''' </summary>
    Sub New(schema$, table$)
        Me.TableName = $"{schema.EncorchetaSiToca}.{table.EncorchetaSiToca}"
    End Sub

    ''' <summary>
    ''' ForeignKeys, PkColumns and AdditionalTables start as empty arrays rather than Nothing, while
    ''' Indexes and OrderColumns start as Nothing.
    ''' </summary>
    Property ForeignKeys As IEnumerable(Of IForeignKey) = {} Implements ICommonTable.ForeignKeys
    Property Indexes As IEnumerable(Of TableIndex) Implements ICommonTable.Indexes
    ''' <summary>
    ''' With no stored alias (Nothing or empty) and a TableName present, the getter returns the last
    ''' element of TableName.DividePorPuntosConsiderandoCorchetes. Setting an empty string falls
    ''' back to that same derived value, and the result is Nothing only when both are missing.
    ''' </summary>
    Overridable Property TableAlias$ Implements ITable.TableAlias
        Get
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
    Property TableName$ Implements ITable.TableName
    Property Subquery As ISydadexConsulta Implements ITable.Subquery
    Property PkColumns As IEnumerable(Of String) = {} Implements ITable.PkColumns
    Property IsTimeTable As Boolean Implements ITable.IsTimeTable
    Property YearColumn$ Implements ITable.YearColumn
    Property QuarterColumn$ Implements ITable.QuarterColumn
    Property MonthColumn$ Implements ITable.MonthColumn
    Property OrderColumns As IEnumerable(Of String) Implements ITable.OrderColumns
    Property DetailTableAlias As String Implements ITable.DetailTableAlias
    Property AdditionalTables As IEnumerable(Of String) = {} Implements ITable.AdditionalTables
    Property RowsCount As Integer Implements ITable.RowsCount 'cantidad aproximada de registros; es la que figura en los catálogos de motores
    Property WhereClause As IExpression Implements ITable.WhereClause
    Overridable Property TableColumns As IEnumerable(Of ITableColumn) Implements ITable.TableColumns
    Overridable Property Catalog As ICatalog Implements ITable.Catalog
    Property Diagram As Sql.IDiagram Implements ITable.Diagram
    Property Materialize As Boolean Implements ITable.Materialize
    Property IsView As Boolean Implements ICommonTable.IsView
    Property RenreVoView As ISydadexConsulta
    Public ReadOnly Property HasAlias As Boolean
        Get
            ' A Nothing TableName gives a Nothing right side, which VB string comparison treats as
            ' empty, so any non-empty alias then counts as an alias.
            Return (TableAlias IsNot Nothing) AndAlso TableAlias <> TableName?.ToIdentifier.Name
        End Get
    End Property
    Property SecurityJoin As IJoin Implements ITable.SecurityJoin

    Public ReadOnly Property Identifier As IIdentifier Implements ITableModel.Identifier
        Get
            ' The identifier comes from the alias, not the table name, and is Nothing when
            ' TableAlias is Nothing.
            Return TableAlias?.ToIdentifier
        End Get
    End Property

    Public ReadOnly Property Joins As IEnumerable(Of IJoinModel) Implements ICommonTable.Joins, ITableModel.Joins
        Get
            ' The null-conditional stops the whole chain, so a table without a Catalog yields
            ' Nothing instead of an empty sequence. Each enumeration wraps the catalog's joins in
            ' fresh JoinModel objects.
            Return Catalog?.JoinsFrom(Me).EmptyIfNull.Select(
                Function(j) New JoinModel(j)
            )
        End Get
    End Property

    Public ReadOnly Property Columns As IEnumerable(Of ICommonTableColumn) Implements ICommonTable.Columns
        Get
            ' Only TableColumns elements that also implement ICommonTableColumn are kept; this is
            ' Nothing when TableColumns is Nothing.
            Return TableColumns?.OfType(Of ICommonTableColumn)
        End Get
    End Property

    Public ReadOnly Property SelectAllSql As String
        Get
            ' A subquery table returns the subquery's own RenreVo text, and its TableColumns are
            ' not consulted.
            If Me.IsSubquery Then Return Subquery.RenreVo
            Dim columnSqls As New List(Of String)
            For Each item In Me.TableColumns
                ' A calculated column is emitted as its expression aliased by its name, and any
                ' other column by its name alone. For example, a plain column A and a calculated
                ' column B give the lines "A" and "<expression> AS B" between SELECT and FROM.
                If item.IsCalculatedColumn Then
                    columnSqls.Add($"{item.Expression.RenreVo} AS {item.Name.EncorchetaSiToca}")
                Else
                    columnSqls.Add($"{item.Name.EncorchetaSiToca}")
                End If
            Next
            Dim s As New Text.StringBuilder
            s.AppendLine("SELECT")
            s.AppendLine(columnSqls.JoinCommaLines.Tabulado)
            ' The FROM target is the FullName of the identifier built from TableName, not the
            ' alias.
            s.AppendLine($"FROM {TableName.ToIdentifier.FullName}".NoTranslate)
            Return s.ToString
        End Get
    End Property

    Property AllowGrainExpansion As Boolean

    ''' <summary>
    ''' The columns of the primary key: those marked IsPk or named in PkColumns.
    ''' </summary>
    Public ReadOnly Property PrimaryKeyColumns As IEnumerable(Of ICommonTableColumn)
        Get
            ' A column marked IsPk and also listed in PkColumns still appears once, and the list
            ' is materialised, so later changes to the columns do not alter it.
            Return Columns.EmptyIfNull.Where(Function(c) c.IsPk OrElse PkColumns.EmptyIfNull.Any(Function(pk) pk.EsEquivalente(c.Name))).ToList
        End Get
    End Property

    Public Function ContainsColumn(columnName As String) As Boolean
        ' This searches all of TableColumns, including columns that are not ICommonTableColumn,
        ' and returns False when TableColumns is Nothing.
        Return TableColumns.EmptyIfNull.Any(Function(c) c.Name.EsEquivalente(columnName))
    End Function

    Public ReadOnly Property IsSubquery As Boolean Implements ICommonTable.IsSubquery
        Get
            Return Subquery IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' A table shown as a view of the catalog; the view is named ViewName, by default the table alias.
    ''' </summary>
    Property ShowAsView As Boolean Implements ICommonTable.ShowAsView
    Property ViewName As String Implements ICommonTable.ViewName
        Get
            ' Only a Nothing backing value falls back to the alias; an empty string set here is
            ' returned as it is.
            Return If(_ViewName, TableAlias)
        End Get
        Set(value As String)
            _ViewName = value
        End Set
    End Property
    Private _ViewName As String

    ''' <summary>
    ''' As a data model table (entity diagrams), a catalog table reads and writes its own name and columns.
    ''' </summary>
    Private Property ITableModel_SourceName As String Implements ITableModel.SourceName
        Get
            Return TableName
        End Get
        Set(value As String)
            TableName = value
        End Set
    End Property
    Private Property ITableModel_TargetTableName As String Implements ITableModel.TargetTableName
        Get
            Return TableName
        End Get
        Set(value As String)
            TableName = value
        End Set
    End Property
    Private Property ITableModel_Columns As IEnumerable(Of ICommonTableColumn) Implements ITableModel.Columns
        Get
            Return Columns
        End Get
        Set(value As IEnumerable(Of ICommonTableColumn))
            ' Cast is lazy, so an element that does not implement ITableColumn fails only when
            ' TableColumns is enumerated. Reading back goes through Columns, which filters to
            ' ICommonTableColumn.
            TableColumns = value?.Cast(Of ITableColumn)
        End Set
    End Property
End Class

''' <summary>
''' Name, Guid and Expression are overridable; Name and Guid each satisfy two interfaces, so either
''' view of the column sees the same value.
''' </summary>
<SerializationPriority(SerializationPriorities.First)>
Public Class CommonTableColumn
    Implements ICommonTableColumn, ITableColumn, ISchemaElement

    Sub New()
    End Sub

    Property DataType As String Implements ICommonTableColumn.DataType
    Property Table As ITable Implements ITableColumn.Table
    Overridable Property Name As String Implements ITableColumn.Name, ICommonTableColumn.Name
    Overridable Property Guid As String Implements ISchemaElement.Guid, ITableColumn.Guid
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
    ''' <summary>
    ''' The None defaults for UnderlineType and StrikeoutType are the values IsEmpty treats as
    ''' unset.
    ''' </summary>
    Public Property UnderlineType As UnderlineTypes = UnderlineTypes.None Implements IFontProperties.UnderlineType
    Public Property UnderlineColor As NamedColor Implements IFontProperties.UnderlineColor

    Public Property StrikeoutType As StrikeoutTypes = StrikeoutTypes.None Implements IFontProperties.StrikeoutType

    Public Function IsEmpty() As Boolean
        ' This is True only when every style is at its default: all flags False, both colors
        ' Nothing, FontName Nothing or empty, and FontSize without a value. For example, setting
        ' only FontSize to 12 makes it False.
        Return (Not AllCapitals) AndAlso (Not IsBold) AndAlso (Not IsItalic) _
            AndAlso (ForegroundColor Is Nothing) AndAlso FontName.IsNullOrEmpty AndAlso (Not FontSize.HasValue) AndAlso
                Me.UnderlineType = UnderlineTypes.None AndAlso UnderlineColor Is Nothing AndAlso Me.StrikeoutType = StrikeoutTypes.None AndAlso (Not Subscript) AndAlso
                Not Superscript
    End Function
End Class
