' A grid table view that exposes a bindable DataPanel, supplies an AnalysisGridViewHelper as its
' helper, and after each layout refresh subscribes the panel's row data to the current root rows
' container.
Imports System.Windows
Imports ValmeZo
Imports DorsaVel.Reports

Namespace BellaLin.View
Public Class AnalysisTableView
	Inherits TableViewExtendido
	Implements IAnalysisGridView

	Public Shared ReadOnly PanelProperty As DependencyProperty =
		DependencyProperty.Register("Panel", GetType(DataPanel), GetType(AnalysisTableView))

	Public Property Panel As DataPanel Implements IAnalysisGridView.Panel
		Get
			Return GetValue(PanelProperty)
		End Get
		Set(value As DataPanel)
			SetValue(PanelProperty, value)
		End Set
	End Property

	Protected Overrides Function CreateHelper() As Wpf.GridViewHelperBase
		Return New AnalysisGridViewHelper(Me)
	End Function

	Protected Overrides Sub RaiseBeforeLayoutRefresh(e As DevExpress.Xpf.Core.CancelRoutedEventArgs)
		MyBase.RaiseBeforeLayoutRefresh(e)
		' The subscription is queued at Render priority instead of running inline, so it runs
		' after the refresh work already queued ahead of it and uses the rows container as it
		' stands then.
		Dispatcher.BeginInvoke(Threading.DispatcherPriority.Render,
			Sub()
				RowStateHelper.SubscribeRowsData(Panel, RootRowsContainer)
			End Sub)
	End Sub
End Class
End Namespace
