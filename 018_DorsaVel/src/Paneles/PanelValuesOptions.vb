' Carries a query and its source to PanelValores, with a default MaxRows of 1000000.
Imports ValmeZo
Imports Sydadex.Sql

Namespace Paneles
Public Class PanelValuesOptions

    Public Property EngineContext As EngineContext
    Public Property Connection As IDataSource
    Public Property MaxRows As Integer = 1000000
    Public Property RenreVo As String

End Class
End Namespace
