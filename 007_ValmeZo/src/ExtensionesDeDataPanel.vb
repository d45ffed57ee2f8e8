Imports Sydadex.Sql

''' <summary>
''' Extensiones de <see cref="DataPanel"/>
''' </summary>
Public Module ExtensionesDeDataPanel
    ''' <summary>Obtiene el <see cref="DataPanel"/> con opciones de panel potenciadas</summary>
    ''' <param name="panel">panel</param>
    ''' <param name="opt">opciones del panel</param>
    ''' <returns>panel java script</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDevExpressPanel(panel As DataPanel, opt As MarkdownOptions, engine As EngineContext) As DevExpressPanel
        ' Going through Object lets the cast compile whatever GetDisplay declares; it throws
        ' InvalidCastException at run time when the display is not a DevExpressPanel.
        Return DirectCast(CObj(New DisplaySourceCatalog(panel).GetDisplay(opt, engine)), DevExpressPanel)
    End Function

    ''' <summary>Elementos de negocio utilizado en el panel</summary>
    ''' <param name="panel">panel</param>
    ''' <returns>elemento de negocio</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Iterator Function UsedBusinessItems(panel As DataPanel) As IEnumerable(Of IBusinessItem)
        Dim bi As IBusinessItem
        Dim consulta As Query = panel.Consulta
        ' A panel without a query yields an empty sequence.
        If consulta IsNot Nothing Then
            'Filtros de selección
            If Not consulta.Predicates.SubPredicates.IsNullOrEmpty Then
                For Each bi In panel.Consulta.Predicates.SubBusinessItems
                    Yield bi
                Next
            End If
            'Filtros en los datos
            For Each col In consulta.Columns
                If Not col.Filters.SubPredicates.IsNullOrEmpty() Then
                    For Each bi In col.Filters.SubBusinessItems()
                        Yield bi
                    Next
                End If
                ' Expression items are yielded for every column, filtered or not; nothing here
                ' removes duplicates, so an item used twice comes back twice.
                For Each bi In col.SydadexExpression.SubBusinessItems
                    Yield bi
                Next
            Next
        End If
    End Function
End Module
