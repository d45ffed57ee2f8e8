Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeCubeItemName

    ''' <summary>
    ''' The name a cube item takes from its expression (AutomaticName): the name of the business
    ''' item the expression names, else the expression written without GUIDs or brackets.
    ''' </summary>
    <Extension> Public Function AutomaticNameForCubeItem(expr As IExpression) As String
        If expr Is Nothing Then Return Nothing
        Dim bi = If(expr.Catalog Is Nothing, Nothing, expr.BusinessItem)
        If bi IsNot Nothing Then Return bi.Name
        Return expr.RenreVoWithoutGuids.Replace("[", "").Replace("]", "")
    End Function

End Module
