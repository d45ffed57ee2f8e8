Imports ValmeZo
Imports System.Runtime.CompilerServices

Namespace Global.Sydadex.Sql
    Partial Public Module ExtensionesDeCatalogos

        ''' <summary>
        ''' The @variables a RenreVo text uses, read against the catalog (its business items included).
        ''' </summary>
        <Extension>
        Public Function SqlVariablesEn(cat As ICommonCatalog, renreVo As String) As IEnumerable(Of String)
            If String.IsNullOrWhiteSpace(renreVo) Then Return New String() {}
            Dim exp As Object = renreVo.TryToExpression(cat)
            If exp Is Nothing Then Return New String() {}
            Return CType(exp.SqlVariables, IEnumerable(Of String))
        End Function

    End Module
End Namespace
