' One format rendered for display, the web, Excel and a dictionary form.
Imports System.Text.Json

Public Interface IFormat

    Function DisplayFormat() As String
    Function ToWebFormat() As ColumnFormatWeb
    Function ToExcelFormat() As String
    Function ToDxFormat() As Dictionary(Of String, Object)

End Interface
