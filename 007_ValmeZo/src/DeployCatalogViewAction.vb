''' <summary>
''' Step of a catalog deployment that creates (or replaces) one of the catalog's views from its
''' RenreVo query.
''' </summary>
Public Class DeployCatalogViewAction
    Inherits DeployCatalogStepAction

    Private ReadOnly View As CommonTable

    Public Sub New(ByVal view As CommonTable)
        Me.View = view
    End Sub

    Public Overrides Function RenreVoCode() As String
        Return String.Format("CREATE OR ALTER VIEW {0} AS{1}{2}", Me.View.TableName, Environment.NewLine, Me.View.RenreVoView.RenreVo)
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("Deploy VIEW {0}", Me.View.TableName)
    End Function

End Class
