' A query bound to a data panel, with a column collection that follows the panel's change rules.
' SydadexQuery takes its catalog from the panel's dashboard when it can reach one. Its factory
' overrides create SydadexQueryColumnCollection and SydadexQueryColumn objects, so the collection
' can cast the columns it creates. The collection reads AllowChanges and the panel from its query,
' drops edits that are not allowed, and re-raises each column's ChartSerieTypeChanged event as its
' own.
Imports ValmeZo
Imports Sydadex.Language
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Public Class SydadexQuery
    Inherits Query


#Region "Propiedades"

    Public Property Panel As DataPanel

    Public Overrides ReadOnly Property AllowChanges() As Boolean
        Get
            ' A query with no panel accepts changes; otherwise the panel's AllowChangesOnQuery
            ' decides.
            Return If(Panel Is Nothing, True, Panel.AllowChangesOnQuery)
        End Get
    End Property

    Public Shadows Property Columns As SydadexQueryColumnCollection
        Get
            ' Shadows changes the type of the base Columns property, and the collection factories
            ' below create SydadexQueryColumnCollection objects.
            Return MyBase.Columns
        End Get
        Protected Set(value As SydadexQueryColumnCollection)
            MyBase.Columns = value
        End Set
    End Property

    Public Overrides Property Catalog As ICommonCatalog
        Get
            ' The panel's dashboard catalog is used when it can be reached. Otherwise the stored
            ' catalog is returned, so a value set here is read back only in that case.
            Return If(Panel?.Dashboard?.Catalogo, MyBase.Catalog)
        End Get
        Set(value As ICommonCatalog)
            MyBase.Catalog = value
        End Set
    End Property


#End Region


#Region "Methods"

    Protected Overrides Function NewColumnCollection() As QueryColumnCollection
        Return New SydadexQueryColumnCollection(Me)
    End Function

    Protected Overrides Function NewColumnCollection(cols As IEnumerable(Of IQueryColumn)) As QueryColumnCollection
        Return New SydadexQueryColumnCollection(Me, cols)
    End Function


    Public Overrides Function NewColumn() As QueryColumn
        Return New SydadexQueryColumn(Me, String.Empty)
    End Function


#End Region


#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(catalog As ICommonCatalog, sql As String)
        MyBase.New(catalog, sql)
    End Sub

    Public Sub New(c As ICommonCatalog)
        MyBase.New(c)
    End Sub


    Public Sub New(query As ISydadexConsulta)
        MyBase.New(query)
    End Sub


#End Region


End Class

Public Class SydadexQueryColumnCollection
    Inherits QueryColumnCollection


#Region "Propiedades"

    Public Shadows ReadOnly Property Query As SydadexQuery
        Get
            Return MyBase.Query
        End Get
    End Property

    Private ReadOnly Property Panel As DataPanel
        Get
            Return Query.Panel
        End Get
    End Property

    Public ReadOnly Property AllowChanges As Boolean
        Get
            Return Query.AllowChanges
        End Get
    End Property


#End Region


#Region "Constructors"

    Public Sub New(c As SydadexQuery)
        MyBase.New(c)
    End Sub

    Public Sub New(c As SydadexQuery, cols As IEnumerable(Of IQueryColumn))
        MyBase.New(c, cols)
    End Sub


#End Region


#Region "Methods"

    Public Overloads Overrides Function NewColumn(o As ICommonBusinessItem) As QueryColumn
        Return New SydadexQueryColumn(Query, o)
    End Function

    Public Overloads Overrides Function NewColumn(col As ISydadexColumn) As QueryColumn
        Return New SydadexQueryColumn(Query, col)
    End Function

    Protected Overrides Sub MoveItem(oldIndex As Integer, newIndex As Integer)
        ' A move goes through when changes are allowed and there is no panel, or when the panel
        ' allows moving columns.
        If (AllowChanges AndAlso Panel Is Nothing) OrElse Panel.AllowMoveColumns Then
            MyBase.MoveItem(oldIndex, newIndex)
        End If
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As QueryColumn)
        ' An insert that is not allowed is dropped without an exception, and the collection stays
        ' unchanged.
        If AllowChanges Then
            MyBase.InsertItem(index, item)
        End If
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        If AllowChanges Then
            MyBase.RemoveItem(index)
        End If
    End Sub


    Protected Overrides Sub SuscribirseAEventosColumna(c As QueryColumn)
        MyBase.SuscribirseAEventosColumna(c)
        ' The cast needs every column to be an SydadexQueryColumn, which the NewColumn
        ' overrides provide.
        AddHandler c.Cast(Of SydadexQueryColumn).ChartSerieTypeChanged, AddressOf RaiseChartSerieTypeChanged

    End Sub

    Protected Overrides Sub DescribirseAEventosColumna(c As QueryColumn)
        MyBase.DescribirseAEventosColumna(c)
        ' This matches the subscription, so a removed column stops forwarding its event.
        RemoveHandler c.Cast(Of SydadexQueryColumn).ChartSerieTypeChanged, AddressOf RaiseChartSerieTypeChanged
    End Sub


    Public Event ChartSerieTypeChanged As EventHandler

    Private Sub RaiseChartSerieTypeChanged(sender As Object, e As EventArgs)
        ' The original sender is kept, so handlers receive the column whose series type changed.
        RaiseEvent ChartSerieTypeChanged(sender, e)
    End Sub


#End Region


End Class
