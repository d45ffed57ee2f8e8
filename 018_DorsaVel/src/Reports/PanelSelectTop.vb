' Edits a TopFilter in place: row limit, percent mode, order and group columns. The constructor
' binds the panel to the filter as its model, marks it enabled, turns a zero limit into 3 and
' records whether the SQL dialect supports TOP percent. Show supplies an empty filter when none is
' given and separates three outcomes: cancel, accept with a filter, and accept with nothing
' assigned, which returns Nothing as a successful result.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel.Controles
Imports DorsaVel.Paneles
Imports System.ComponentModel

Namespace Reports
Public Class PanelSelectTop
    Inherits PanelBase

    <ModelProperty>
    Public Property Name As String

    <ModelProperty>
    Public Property IsEnabled As Boolean

    <ModelProperty>
    Public Property Limit As Int32

    <ModelProperty>
    Public Property IsPercent As Boolean

    <ModelProperty>
    Public Property OrderBy As IEnumerable(Of IColumnOrder)

    <ModelProperty>
    Public Property GroupBy As IEnumerable(Of String)

    Dim _DialectAllowPercen As Boolean

    ''' <summary>
    ''' Percent is offered only when the dialect allows it and the filter is enabled.
    ''' </summary>
    Public ReadOnly Property AllowPercent As Boolean
        Get
            Return _DialectAllowPercen AndAlso IsEnabled
        End Get
    End Property


    Private ReadOnly EditedTopFilter As TopFilter

    Public ReadOnly Property AvailableColumns As IEnumerable(Of NameWithIcon)

    Public Sub New(
                  ByVal topFilter As TopFilter,
                  ByVal availableColumns As IEnumerable(Of NameWithIcon),
                  ByVal dialect As SqlDialect)

        MyBase.New(ValmeZo.Language.Literals.ConfigureTop)
        Me.InitializeComponent()
        Me.EditedTopFilter = topFilter
        Me._AvailableColumns = availableColumns
        Me.EstablecerViewModel(Me.EditedTopFilter, False)
        Me._DialectAllowPercen = dialect.AllowTopPercent
        Me.IsEnabled = True
        ' A limit of 0 counts as unset, so a new filter starts at 3 rows.
        If Me.Limit = 0 Then Me.Limit = 3
        Me.NotifySomePropertiesMightHaveChanged()
        Me.StartSize = New System.Windows.Size(520, 380)
        Me.AcceptIconVisible = False
    End Sub

    Public Shared Function Show(ByVal topFilter As TopFilter,
                              ByVal query As Query) As PanelResult(Of TopFilter)
        ' Offers every query column and takes the dialect from the query's catalog.
        Return Show(topFilter, query.Columns.Select(Function(col) col.ToNameWithIcon), query.Catalog.Dialect)
    End Function

    Public Overrides Function GuardarCambios() As Boolean

        ' With group columns and no order columns the panel stays open; order columns are required
        ' only when grouping is present.
        If Me.GroupBy.IsNullOrEmpty = False AndAlso Me.OrderBy.IsNullOrEmpty Then
            UserInteraction.Box(ValmeZo.Language.Literals.WhenGroupColumnsExistsNeedTospecifyOrderColumns)
            Return False
        End If

        Return MyBase.GuardarCambios()
    End Function

    Public Shared Function Show(ByVal topFilter As TopFilter,
                                ByVal availableColumns As IEnumerable(Of NameWithIcon),
                                ByVal dialect As SqlDialect) As PanelResult(Of TopFilter)

        Dim returned As TopFilter = Nothing

        If topFilter Is Nothing Then
            returned = New TopFilter
        Else
            returned = topFilter
        End If

        If VentanaBase.MostrarVentana(New PanelSelectTop(returned, availableColumns, dialect)) Then
            ' An accepted filter with no assigned property reports success with Nothing, so
            ' callers can drop the filter instead of storing an empty one.
            If returned.IsAnyPropertyAssigned Then Return New PanelResult(Of TopFilter)(returned, True)
            Return New PanelResult(Of TopFilter)(Nothing, True)
        Else
            Return PanelResult(Of TopFilter).Cancelled
        End If

    End Function

End Class
End Namespace
