' Shows the rows a query returns in the grid valores, either as a dialog that returns the selected
' row or in a non-modal window. Every Mostrar and Show overload fills a PanelValuesOptions and
' goes through the private constructor, which copies the connection, engine context, row limit and
' query text into properties. The grid refreshes when the panel loads, but only if a connection or
' an engine context is set.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Paneles
Partial Public Class PanelValores
    Inherits PanelBase

    Public ReadOnly Property SelectedRow As DataRow
        Get
            ' A missing selection or an item that is not a DataRowView gives Nothing.
            Dim drv As DataRowView = TryCast(valores.SelectedItem, DataRowView)
            Return If(drv Is Nothing, Nothing, drv.Row)
        End Get
    End Property

    Private Sub New(options As PanelValuesOptions)
        MyBase.New(Literals.TableValues)
        Me.InitializeComponent()
        Me.StartSize = New Size(900, 650)
        Me.Connection = options.Connection
        Me.EngineContext = options.EngineContext
        Me.MaxRows = options.MaxRows
        Me.RenreVo = options.RenreVo
        MostrarBtnCancelar = False
        Me.BtnAceptarSoloCierra = True
        Me.Clon = New Clon(Me)
        Me.DataContext = Me.Clon
    End Sub

    Public Shared Function Mostrar(ByVal conn As IDataSource, ByVal tabla As TableInfo) As DataRow
        ' The query selects all rows of the table. MaxRows keeps the options default.
        Return ShowDialog(New PanelValuesOptions With {.Connection = conn, .RenreVo = tabla.Identifier.SelectAllSql(Nothing)})
    End Function

    Public Shared Function Mostrar(ByVal conn As IDataSource, ByVal tabla As TableInfo, ByVal maxRows As Integer) As DataRow
        Return ShowDialog(New PanelValuesOptions With {.Connection = conn, .RenreVo = tabla.Identifier.SelectAllSql(Nothing), .MaxRows = maxRows})
    End Function

    Public Shared Function Mostrar(ByVal conn As IDataSource, renreVo As String) As DataRow
        Return ShowDialog(New PanelValuesOptions With {.Connection = conn, .RenreVo = renreVo})
    End Function

    Public Shared Function Mostrar(cat As ICommonCatalog, ByVal renreVo As String) As DataRow
        ' This overload sets only EngineContext, so Connection stays Nothing. The SQL is
        ' transpiled with the catalog's engine context and, through ?., that context's connection,
        ' which becomes Nothing when the context is Nothing.
        Return ShowDialog(New PanelValuesOptions With {.EngineContext = cat.EngineContext, .RenreVo = renreVo.TranspileSelect(New TranspileContext With {.EngineContext = cat.EngineContext, .Connection = cat.EngineContext?.Connection})})
    End Function

    ''' <summary>
    ''' Overloads is needed because the base class already has an instance ShowDialog, which is
    ''' called on the next lines.
    ''' </summary>
    Public Overloads Shared Function ShowDialog(ByVal options As PanelValuesOptions) As DataRow
        Dim p As New PanelValores(options)
        ' The selected row is returned only when the dialog reports True.
        If p.ShowDialog Then
            Return p.SelectedRow
        Else
            Return Nothing
        End If
    End Function

    Public Shared Sub Show(options As PanelValuesOptions)
        VentanaBase.MostrarVentanaNoModal(New PanelValores(options))
    End Sub

    Public Shared Sub Show(ByVal conn As IDataSource, renreVo As String)
        Show(New PanelValuesOptions With {.Connection = conn, .RenreVo = renreVo})
    End Sub

    Public Property MaxRows As Integer

    Public Property Connection As IDataSource

    Public Property RenreVo As String

    Public Property EngineContext As EngineContext

    Private Sub PanelBase_Loaded(sender As Object, e As RoutedEventArgs)
        ' With neither source set, a warning is shown and the grid is left unfilled.
        If Me.Connection Is Nothing AndAlso Me.EngineContext Is Nothing Then
            UserInteraction.BoxWarning(Literals.ThereIsNoEstablishedConnectionAtThisTime)
            Exit Sub
        End If
        valores.Actualizar()
    End Sub


End Class
End Namespace
