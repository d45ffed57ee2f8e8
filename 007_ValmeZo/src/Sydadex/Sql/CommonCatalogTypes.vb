' Declares contracts shared across the catalog: the current web request, updating an installed
' app, errors and a serializer, plus enums for business item kinds and panel widths. The report
' interfaces nest, so a web report holds rows and each row holds panels. Each of the three report
' interfaces, and the error interface, carries an SDL attribute with its own string.
Imports Sydadex.Sql

#Region "Common Catalog"


Public Interface ICurrentWebRequest
    ReadOnly Property Uri As Uri
    ReadOnly Property CurrentUser As String
    ReadOnly Property IsLocalRequest As Boolean
    ReadOnly Property SessionGuid As String
    Function AbsoluteUriOf(relativeUri As String) As String
End Interface

Public Enum BusinessItemTypeJs
    Folder
    Dimension
    Measure
    Filter
End Enum

''' <summary>
''' Col1 to Col12 take the values 1 to 12, so a width reads directly as a column count, and Auto is
''' 0.
''' </summary>
Public Enum PanelWidth As Integer
    Auto = 0
    Col1 = 1
    Col2 = 2
    Col3 = 3
    Col4 = 4
    Col5 = 5
    Col6 = 6
    Col7 = 7
    Col8 = 8
    Col9 = 9
    Col10 = 10
    Col11 = 11
    Col12 = 12
End Enum


<SDL("REPORT PANEL")> Public Interface IReportPanel
    Property Name As String
    Property Width As PanelWidth
    Property Color As String
End Interface


<SDL("REPORT ROW")> Public Interface IReportRow
    Property Name As String
    Property Items As IEnumerable(Of IReportPanel)
End Interface

<SDL("REPORT WEB")> Public Interface IReportWeb
    Property Name As String
    Property Rows As IEnumerable(Of IReportRow)
End Interface


Public Interface ISquirrelWindows
    Function UpdateAppAsync() As Threading.Tasks.Task
    Sub UpdateApp()
    ReadOnly Property CurrentlyInstalledVersion() As Version
    Property UpdateVersion As Version
End Interface


<SDL("Error")> Interface IError
    Property Message As String
    Property StackTrace As String
    Property ExceptionType As Type
End Interface

Public Interface IJsonSerializer
    ReadOnly Property Serialize As Object
End Interface

#End Region
