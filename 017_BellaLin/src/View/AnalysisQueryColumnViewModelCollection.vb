' Query column view-model collection whose factory wraps each QueryColumn in a new
' AnalysisQueryColumnViewModel.
Imports ValmeZo
Imports DorsaVel.Reports

Namespace BellaLin.View
    Public Class AnalysisQueryColumnViewModelCollection

        Inherits QueryColumnViewModelCollection

        Public Sub New(columns As QueryColumnCollection)
            MyBase.New(columns, Function(col As QueryColumn) New AnalysisQueryColumnViewModel(col))
        End Sub

    End Class
End Namespace
