' Table model whose source is SQL text held directly in RenreVo, which can also be parsed into a
' statement.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

<SDL("SQL TABLE MODEL")>
Public Class SqlTableModel : Inherits TableModel

    Public Property RenreVo As String

    Public Overrides Function GetRenreVo() As String
        Return RenreVo
    End Function

    Public Function Query() As ISydadexConsulta
        Return RenreVo.ToQueryStatement()
    End Function

End Class
