Imports System.ComponentModel
Imports ValmeZo

Namespace Reports

    ''' <summary>
    ''' What a copy request takes from the panel: the selected rows or all of them.
    ''' </summary>
    Public Enum CopyTypes
        Selection
        All
    End Enum

    Public Class CopyEventArgs
        Inherits EventArgs

        Public Sub New(copyType As CopyTypes)
            Me.CopyType = copyType
        End Sub

        Public ReadOnly Property CopyType As CopyTypes
    End Class

    ''' <summary>
    ''' View model of one data panel of a dashboard sheet (DataContext of the panel view and of the
    ''' ribbon's panel type selector). It hands the view's requests on to the DataPanel and tells
    ''' the view, through its events, when the panel changed or asks to be copied, renamed or closed.
    ''' </summary>
    Public Class PanelViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Event SelectionChanged As EventHandler
        Public Event RequestClose As EventHandler
        Public Event PanelUpdated As EventHandler
        Public Event CopyRequest(sender As Object, e As CopyEventArgs)
        Public Event ChangeNameRequest As EventHandler

        Private WithEvents _Panel As DataPanel

        Public Sub New(p As DataPanel)
            _Panel = p
            SetTipoPanel = New Comando(Sub(t) ChangePanelType(CType(t, PanelType)), Function() Not DashboardIsReadOnly)
            CopiarCommand = New Comando(Sub() RaiseEvent CopyRequest(Me, New CopyEventArgs(CopyTypes.Selection)))
            CerrarCommand = New Comando(Sub() RaiseEvent RequestClose(Me, EventArgs.Empty), Function() Not DashboardIsReadOnly)
            RenombrarCommand = New Comando(Sub() RaiseEvent ChangeNameRequest(Me, EventArgs.Empty), Function() Not DashboardIsReadOnly)
        End Sub

        Public ReadOnly Property Panel As DataPanel
            Get
                Return _Panel
            End Get
        End Property

        Public ReadOnly Property Dashboard As Dashboard
            Get
                Return _Panel?.Dashboard
            End Get
        End Property

        ''' <summary>
        ''' The program decides whether the dashboard may be changed (BellaLin: viewer mode or a
        ''' read-only document).
        ''' </summary>
        Public Overridable ReadOnly Property DashboardIsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property PanelType As PanelType
            Get
                Return _Panel.Type
            End Get
        End Property

        ''' <summary>Command of the ribbon's panel type buttons; the parameter is the PanelType.</summary>
        Public ReadOnly Property SetTipoPanel As Comando
        Public ReadOnly Property CopiarCommand As Comando
        Public ReadOnly Property CerrarCommand As Comando
        Public ReadOnly Property RenombrarCommand As Comando

        Private Sub ChangePanelType(t As PanelType)
            If _Panel.Type = t Then Return
            _Panel.Type = t
            RaisePropertyChanged(NameOf(PanelType))
            RaiseEvent PanelUpdated(Me, EventArgs.Empty)
        End Sub

        Public Sub AddIntoQuery(o As ICommonBusinessItem)
            _Panel.AddIntoQuery(o)
        End Sub

        Public Sub AddExpressionIntoQuery(exp As Sydadex.Sql.IExpression)
            _Panel.AddExpressionIntoQuery(exp)
        End Sub

        Public Sub AddFunctionIntoQuery(bi As ICommonBusinessItem, op As CustomSqlFunctions)
            _Panel.AddFunctionIntoQuery(bi, op)
        End Sub

        ''' <summary>
        ''' A business item dropped with Ctrl on the panel: a new drill item whose query is the
        ''' panel's with that item added. Folders, filters and other objects are refused.
        ''' </summary>
        Public Function TryCreateNewDrillItemFromObject(item As Object) As Boolean
            Dim bi = TryCast(item, ICommonBusinessItem)
            If bi Is Nothing OrElse bi.EsCarpeta OrElse bi.EsFiltro OrElse _Panel.Consulta Is Nothing OrElse Not _Panel.AllowChangesOnQuery Then
                Return False
            End If
            Dim q = _Panel.Consulta.Clone()
            q.Columns.AddColumna(bi)
            Dim col = q.Columns.Cast(Of QueryColumn).LastOrDefault()
            Dim d As New DrillItem With {
                .Data = q,
                .Type = If(col IsNot Nothing AndAlso col.IsMeasure, DrillItemTypes.Indicators, DrillItemTypes.Dimensions)
            }
            _Panel.DrillItems = _Panel.DrillItems.EmptyIfNull().Concat({d}).ToList()
            RaisePropertyChanged(NameOf(Panel))
            Return True
        End Function

        ''' <summary>The report asked its panels to run again (ribbon "update report").</summary>
        Public Sub NotifyReportUpdateRequested()
            If _Panel.TieneQueEjecutarse Then
                _Panel.ExcuteAsync()
            End If
        End Sub

        ''' <summary>Report-level properties (fonts, palette, read-only state) may have changed.</summary>
        Public Sub NotifyPropertiesLinkedToReportMayHaveChanged()
            RaisePropertyChanged(NameOf(DashboardIsReadOnly))
            RaisePropertyChanged(NameOf(Panel))
            SetTipoPanel.RaiseCanExecuteChanged()
        End Sub

        Public Sub RaiseSelectionChanged()
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub Panel_QueryUpdated(sender As Object, e As EventArgs) Handles _Panel.QueryUpdated
            RaisePropertyChanged(NameOf(Panel))
            RaiseEvent PanelUpdated(Me, EventArgs.Empty)
        End Sub

        Private Sub Panel_EstadoCambiado(sender As Object, e As EventArgs) Handles _Panel.EstadoCambiado
            RaisePropertyChanged(NameOf(Panel))
        End Sub

        Public Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
