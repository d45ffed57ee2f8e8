Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A set of useful extensions to deal with hierarchy of <see cref="IReportBase">s.
''' </summary>
Public Module ExtensionesDeReport
    ''' <summary>
    ''' Iterates recursively <see cref="IReportBase"/>
    ''' </summary>
    ''' <param name="reports"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Iterator Function ActualReports(reports As IEnumerable(Of IReportBase)) As IEnumerable(Of Report)
        ' A null input yields nothing. Order is depth-first. Report is checked first, so an
        ' item that is both a Report and a container yields only itself. Other items are
        ' skipped.
        For Each r In reports.EmptyIfNull
            If TypeOf (r) Is Report Then
                Yield CType(r, Report)
            ElseIf TypeOf r Is IReportContainer Then
                For Each rep In CType(r, IReportContainer).Items.ActualReports
                    Yield rep
                Next
            End If
        Next
    End Function
End Module
