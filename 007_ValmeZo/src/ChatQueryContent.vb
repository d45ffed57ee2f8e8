' Query content taken from a model reply, which Execute parses and runs on the catalog's engine
' before filling the result rows and column formats. ExecuteQuery accepts either a plain query
' statement (shown as a table) or an object statement that wraps a chart or Excel display, whose
' data source is the query; any other statement throws. Execute catches every failure from parsing
' or running and returns error content holding the fenced query text, instead of letting the
' exception propagate.
Imports System.Text
Imports Sydadex.Sql

Public Class ChatQueryContent
    Inherits ChatContent
    Public Property DisplayType As DisplayType
    Public Property ChartType As ChartSerieSubtype?
    Public Property Query As String
    Public Property Schema As Dictionary(Of String, ColumnFormat)
    Public Property Data As List(Of Dictionary(Of String, Object))
    Public Overrides Function RawText() As String
        Dim result As New StringBuilder
        ' Wrapping the query in fences matches the format GetContent splits on, so the raw text
        ' can be parsed back into query content.
        result.AppendLine("```")
        result.AppendLine(Query.TrimAllWhitespace)
        result.Append("```")
        Return result.ToString
    End Function
    Public Overrides Function Execute(cat As ICommonCatalog, dwhUser As DwhUser) As ChatContent
        Dim ex As ApiError = Nothing
        Try
            ExecuteQuery(cat, dwhUser)
        Catch err As ApiException
            ex = New ApiError(err)
        Catch err As Exception
            ex = New ApiError(err)
        End Try
        If ex Is Nothing Then
            Return Me
        Else
            ' The returned object replaces this one in the message; DisplayType may already be set
            ' here even though Data and Schema are not.
            Return New ChatErrorContent With {
                .RawResponse = Me.RawText,
                .Error = ex
            }
        End If
    End Function
    Private Sub ExecuteQuery(cat As ICommonCatalog, dwhUser As DwhUser)
        ' A missing catalog fails here and ends up as error content.
        NotExpectedException.AssertIsNotNull(cat, Language.Literals.TheCatalogToUseHasNotBeenSpecified)
        Dim stm As IStatement
        Try
            stm = Query.ToStatement
        Catch ex As Exception
            ' Separate wrapper exceptions tell parse failures apart from execution failures.
            Throw New ParseChatException(ex)
        End Try
        ' Nothing unless the statement is an IGenericObject, so only such statements can match the
        ' chart or Excel branches.
        Dim obj As Object = stm.TryCast(Of IGenericObject)?.Value
        Dim qry As IQueryStatement
        If TypeOf stm Is IQueryStatement Then
            qry = stm
            DisplayType = DisplayType.Table
        ElseIf TypeOf obj Is ChartDisplay Then
            Dim chart As ChartDisplay = obj
            DisplayType = DisplayType.Chart
            ChartType = chart.ChartType
            qry = chart.DataSource
        ElseIf TypeOf obj Is ExcelDisplay Then
            Dim excDisplay As ExcelDisplay = obj
            DisplayType = DisplayType.Excel
            qry = excDisplay.DataSource
        Else
            Throw New NotImplementedException
        End If
        Dim dt As DataTable
        Try
            Dim en As EngineContext = cat.EngineContext
            ' The user's parse options are written onto the catalog's engine context before the
            ' query runs.
            en.ParseOptions = dwhUser.DefaultParseOptions
            dt = qry.ExecuteQuery(en)
        Catch ex As Exception
            Throw New ExecuteQueryChatException(ex)
        End Try
        ' Data and Schema are set only when the query succeeds.
        Me.Data = dt.ToDictionaryList
        Me.Schema = dt.ToColumnFormatDicionary
    End Sub
End Class
