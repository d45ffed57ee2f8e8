' Extends the base query column with dashboard settings: hierarchy and selection-filter flags,
' chart series options, data-input settings, and the names used when a panel selection becomes SQL
' filters. Several setters raise ChartSerieTypeChanged or call
' NotifySomePropertiesMightHaveChanges so listeners can react. Panel and CreateEngineContext reach
' the owning query's panel and dashboard, with fallbacks when either is missing. AliasForFilter
' and RenreVoForFilter must point at the same column: the first reads selected values, and the
' second names the column in the filter.
Imports Sydadex.Sql
Imports ValmeZo

<SerializationPriority(SerializationPriorities.ReferencedObjects)>
Public Class SydadexQueryColumn
    Inherits ValmeZo.QueryColumn
    Implements ISydadexQueryColumn

    Public Function Panel() As DataPanel
        ' Returns Nothing when the column has no query or the query has no panel.
        Return DirectCast(Query?.Panel, DataPanel)
    End Function

    Friend Sub UpdateCatalog()
        ' Calculated columns are skipped; for other columns, the expression is moved to the
        ' column's current catalog.
        If Not IsCalculated Then DirectCast(SydadexExpression, ValmeZo.SydadexExpression).ChangeCatalog(Catalog)
    End Sub

    Shadows ReadOnly Property Query As SydadexQuery
        Get
            Return DirectCast(MyBase.Query, SydadexQuery)
        End Get
    End Property

    Public Property IsHierarchyLevel As Boolean Implements ISydadexQueryColumn.IsHierarchyLevel
        Get
            ' Indicator columns never report as hierarchy levels, but the stored flag is kept, so
            ' it applies again if IsMeasure turns false.
            Return If(IsMeasure, False, _IsHierarchyLevel)
        End Get
        Set(value As Boolean)
            _IsHierarchyLevel = value
        End Set
    End Property

    Public Property IsFilteringWhenSelected As Boolean Implements ISydadexQueryColumn.IsFilteringWhenSelected
        Get
            Return _IsFilteringWhenSelected
        End Get
        Set(value As Boolean)
            _IsFilteringWhenSelected = value
            ' Notification happens only when the flag can change the current filter: the panel has
            ' a selection and the column is filterable.
            If Panel IsNot Nothing AndAlso Panel.TieneSeleccion AndAlso AllowFiltering Then
                NotifySomePropertiesMightHaveChanges()
            End If
        End Set
    End Property

    Public ReadOnly Property AllowFiltering As Boolean
        Get
            ' Columns excluded here never get a Fila entry and never appear in selection filters.
            Return Not IsCalculated AndAlso Not IsMeasure
        End Get
    End Property
    Public Sub New()

    End Sub

    Private Sub New(consulta As SydadexQuery)
        MyBase.New(consulta)
    End Sub

    ''' <summary>
    ''' Crea una nueva instancia
    ''' </summary>
    ''' <param name="consulta"></param>
    Private Sub New(consulta As SydadexQuery, nombre As String, expr As IExpression)
        MyBase.New(consulta, nombre, expr)
    End Sub

    ''' <summary>
    ''' Crea una nueva instancia
    ''' </summary>
    ''' <param name="consulta"></param>
    Public Sub New(consulta As SydadexQuery, o As ICommonBusinessItem)
        MyBase.New(consulta, o)
    End Sub

    ''' <summary>
    ''' Crea una nueva instancia
    ''' </summary>
    ''' <param name="consulta"></param>
    Public Sub New(consulta As SydadexQuery, nombre As String)
        MyBase.New(consulta, nombre)
    End Sub

    ''' <summary>
    ''' Crea una nueva instancia, copiándola desde otra
    ''' </summary>
    ''' <param name="consulta"></param>
    Public Sub New(consulta As SydadexQuery, c As SydadexQueryColumn)
        MyBase.New(consulta, c)
    End Sub

    Public Sub New(consulta As SydadexQuery, c As Sql.ISydadexColumn)
        MyBase.New(consulta, c)
    End Sub

    Public Shadows Event ChartSerieTypeChanged(sender As Object, e As EventArgs)
    Public Overloads Property ChartSerieType As PanelType Implements ISydadexQueryColumn.ChartSerieType
        Get
            Return _ChartSerieType
        End Get
        Set(value As PanelType)
            _ChartSerieType = value
            ' Listeners are notified even when the value is unchanged.
            RaiseEvent ChartSerieTypeChanged(Me, System.EventArgs.Empty)
        End Set
    End Property

    Public Shadows Property ChartShowOnSecondaryAxis As Boolean Implements ISydadexQueryColumn.ChartShowOnSecondaryAxis
        Get
            Return _ChartShowOnSecondaryAxis
        End Get
        Set(value As Boolean)
            _ChartShowOnSecondaryAxis = value
            RaiseEvent ChartSerieTypeChanged(Me, System.EventArgs.Empty)
            NotifySomePropertiesMightHaveChanges()
        End Set
    End Property

    Public Overrides Function CreateEngineContext() As EngineContext
        ' Uses the dashboard's context when the column reaches one through its panel, and
        ' otherwise a new EngineContext.
        Return {Panel()?.Dashboard?.EngineContext(), New EngineContext()}.FirstNotNull()
    End Function

    Public Shadows Property DataInputValuesSql As ISydadexConsulta Implements ISydadexQueryColumn.DataInputValuesSql
        Get
            Return _ValuesSql
        End Get
        Set(value As ISydadexConsulta)
            _ValuesSql = value
        End Set
    End Property
    Public ReadOnly Property EsColumnaDataInput As Boolean
        Get
            Return DataInputType <> ColumnDataInputType.None
        End Get
    End Property
    Public Shadows Property DataInputType As ColumnDataInputType Implements ISydadexQueryColumn.DataInputType

    Public Overrides Sub AgregarObjeto(o As ICommonBusinessItem)
        ' Folders and filters are ignored, and any other item becomes a new column placed right
        ' after this one.
        If o.EsCarpeta OrElse o.EsFiltro Then Return
        ' For example, with this column at index 2, the new column goes to index 3.
        Columns.Insert(Columns.IndexOf(Me) + 1, New SydadexQueryColumn(Query, o))
    End Sub

    Public ReadOnly Property UsesUserBusinessItems As Boolean
        Get
            ' The expression is searched for UserBusinessItem entries only when the catalog has
            ' the user business items folder; a Nothing expression counts as none.
            If Catalog.Items.Any(Function(folder) folder.Guid = "UserBusinessItemsFolder") Then
                Return (SydadexExpression?.SubBusinessItems).EmptyIfNull.Any(Function(bi) bi.Is(Of UserBusinessItem))
            End If
            Return False
        End Get
    End Property

    Public Overrides Function RenreVo() As String
        ' Non-calculated columns that use user business items get their expression transpiled
        ' instead of the base text.
        Return If(Not IsCalculated And UsesUserBusinessItems, SydadexExpression.TranspileExpression(), MyBase.RenreVo())
    End Function

    Public ReadOnly Property AliasForFilter As String
        Get
            ' When the business item defines an id, selection values are read from the id column
            ' alias. RenreVoForFilter must name the same column, or the filters will not match
            ' the values.
            If HasIdDefined() Then Return BusinessItem.IdColumnAlias Else Return FieldName
        End Get
    End Property

    Public ReadOnly Property RenreVoForFilter As String
        Get
            If HasIdDefined() Then Return BusinessItem.IdColumn.RenreVo Else Return RenreVo()
        End Get
    End Property

    ''' <summary>
    ''' Defaults to true, so new columns are hierarchy levels and filter on selection unless
    ''' changed.
    ''' </summary>
    Private _IsHierarchyLevel As Boolean = True
    Private _IsFilteringWhenSelected As Boolean = True
    Private _ChartSerieType As PanelType
    Private _ChartShowOnSecondaryAxis As Boolean
    Private _ValuesSql As ISydadexConsulta

End Class
