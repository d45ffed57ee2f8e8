' Defines the base class for plugin commands and the context they receive. Per context, a command
' decides whether it is visible (never, by default) and whether it is enabled (the same as
' visible, by default). It wraps Invoke in a Wpf.Comando whose parameter is that context.
' PluginCommandContext fills in its ancestors through chained constructors: a panel context also
' holds the panel's sheet, that sheet's report and the report's dashboard.
Imports DevExpress.Xpf.Bars
Imports System.Windows.Media
Imports ValmeZo

Namespace BellaLin
Public MustInherit Class PluginCommand
    Public Property Icon As ImageSource
    Public Property RibbonIcon As ImageSource
    Public Property Position As Integer
    Public Property Text As String
    Public Property IsDefault As Boolean

    Public MustOverride Sub Invoke(context As PluginCommandContext)

    ReadOnly Property Command As Wpf.Comando
        Get
            ' Execute and CanExecute receive the command parameter, which BarItem sets to the
            ' context, and pass it straight to Invoke and IsEnabled.
            Return _Command.SetIfNull(Function() New Wpf.Comando(Text, New Wpf.CommandOptions With {
                                                             .Execute = Sub(o) Invoke(o),
                                                             .CanExecute = Function(o) IsEnabled(o),
                                                             .Icon = Icon
                                                             }))
        End Get
    End Property

    Public Overridable Function IsEnabled(context As PluginCommandContext) As Boolean
        Return IsVisible(context)
    End Function

    Public Overridable Function IsVisible(context As PluginCommandContext) As Boolean
        Return False
    End Function
    Dim _Command As Wpf.Comando

    ''' <summary>
    ''' Builds a new bar item on every call. It returns Nothing when the command is hidden, and
    ''' MiddlewarePlugin filters those out.
    ''' </summary>
    Public Function BarItem(context As PluginCommandContext) As BarItem
        If IsVisible(context) Then
            Dim bitem = Wpf.DXFunctions.CrearBarItem(Command)
            bitem.LargeGlyph = RibbonIcon
            bitem.CommandParameter = context
            Return bitem
        Else
            Return Nothing
        End If
    End Function
End Class

Public Class PluginCommandContext
    Public Sub New()
    End Sub
    Public Sub New(doc As Dashboard)
        Me.New()
        _Document = doc
    End Sub
    Public Sub New(report As Report)
        ' A null report is allowed; the chain then leaves Document as Nothing and stores only what
        ' is available.
        Me.new(report?.Dashboard)
        _Report = report
    End Sub
    Public Sub New(sheet As Sheet)
        Me.new(sheet?.Report)
        _Sheet = sheet
    End Sub
    Public Sub New(panel As DataPanel)
        Me.new(panel?.Sheet)
        _Panel = panel
    End Sub
    Public Sub New(panel As DataPanel, row As DataRow)
        Me.new(panel?.Sheet)
        _Panel = panel
        _DoubleClickRow = row
    End Sub
    ReadOnly Property Document As Dashboard
    ReadOnly Property Report As Report
    ReadOnly Property Sheet As Sheet
    ReadOnly Property Panel As DataPanel
    ReadOnly Property DoubleClickRow As DataRow
    ReadOnly Property SelectedRows As IEnumerable(Of DataRow)
        Get
            Return Panel?.RowsSeleccionadas
        End Get
    End Property
    ReadOnly Property SingleSelectedRow As DataRow
        Get
            ' A double-clicked row takes priority over the selection, even if the user has
            ' selected other rows.
            If DoubleClickRow IsNot Nothing Then
                Return DoubleClickRow
            ElseIf SelectedRows?.Count = 1 Then
                Return Panel.RowsSeleccionadas.Single()
            Else
                Return Nothing
            End If
        End Get
    End Property
    ReadOnly Property IsSingleSelectedRow As Boolean
        Get
            Return SingleSelectedRow IsNot Nothing
        End Get
    End Property

    ReadOnly Property HiddenColumn As IQueryColumn
        Get
            ' Nothing when no column is hidden; SingleOrDefault throws if more than one column is
            ' hidden.
            Return Panel?.PanelQuery.Columns.SingleOrDefault(Function(c) Not c.IsVisible)
        End Get
    End Property
End Class
End Namespace
