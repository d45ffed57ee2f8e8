' Column view model that refuses edits when the global or dashboard read-only rule applies to its
' panel's dashboard, and otherwise defers to the base rule.
Imports DorsaVel.Reports

Namespace BellaLin.View
    Public Class AnalysisQueryColumnViewModel
        Inherits QueryColumnViewModel

        Public Sub New(column As ValmeZo.QueryColumn)
            MyBase.New(column)
        End Sub

        Public Overrides ReadOnly Property IsEditAllowed As Boolean
            Get
                Return Not GlobalViewModel.Singleton.IsReadOnly(Panel().Dashboard) AndAlso MyBase.IsEditAllowed
            End Get
        End Property

    End Class
End Namespace
