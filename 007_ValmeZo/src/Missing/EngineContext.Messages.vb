Imports Sydadex.Sql

' Members of EngineContext the actions and views call that its file does not hold.
Partial Public Class EngineContext

    ''' <summary>
    ''' Set while a markdown document is built; its sections and templates read the options here.
    ''' </summary>
    Public Property MarkdownOptions As MarkdownOptions

    ''' <summary>
    ''' True when the program writes its log to the console (Logger.IsConsole).
    ''' </summary>
    Public ReadOnly Property IsConsole As Boolean
        Get
            Return ValmeZo.Logger.IsConsole
        End Get
    End Property

    ''' <summary>
    ''' Writes a line to the log of the running action, or to the context's own log between actions.
    ''' </summary>
    Public Sub WriteText(text As String)
        Call If(CurrentLogger, ContextLogger).WriteLine(text)
    End Sub

    Public Sub WriteWarning(text As String)
        Call If(CurrentLogger, ContextLogger).WriteWarning(text)
    End Sub

    Public Sub WriteError(text As String, ex As Exception)
        Call If(CurrentLogger, ContextLogger).WriteError(text, ex)
    End Sub

    ''' <summary>
    ''' Starts a timed message; the caller changes its text while it works and finishes it.
    ''' </summary>
    Public Function StartText(text As String) As ILogMessage
        Return WriteMessage(text, MessageStyle.Informative, Nothing, True)
    End Function

    ''' <summary>
    ''' Runs a query on the given connection (the context's one when Nothing), logging it as it runs.
    ''' </summary>
    Public Function StartQuery(renreVo As String, connection As IDataSource) As DataTable
        Using message = StartText(renreVo)
            Return If(connection, Me.Connection).ExecuteQuery(renreVo)
        End Using
    End Function

    Public Function GetCatalogByName(name As String) As ICatalog
        Return Catalogs.EmptyIfNull.FirstOrDefault(Function(c) c.Name.EsIgualA(name))
    End Function

    ''' <summary>
    ''' Runs the action with the row's columns as variables, on top of the ones already set.
    ''' </summary>
    Public Sub StackRowAndExecute(row As DataRow, action As Action)
        ExpressionStack.Push(row.ToExpressionDictionary)
        Try
            action()
        Finally
            ExpressionStack.Pop()
        End Try
    End Sub

    ''' <summary>
    ''' Adds predicates the parser pushes down to the tables they name: each is filed under the
    ''' alias of every two-part identifier it uses (t.a = 1 goes under t).
    ''' </summary>
    Public Sub AddDeepPredicates(predicates As IEnumerable(Of IExpression))
        If predicates Is Nothing Then Return
        If ParseOptions.DeepPredicates Is Nothing Then ParseOptions.DeepPredicates = New StringDictionary(Of List(Of IExpression))
        With ParseOptions.DeepPredicates
            For Each predicate In predicates
                Dim columnAliases = predicate.DescendientesTipo(Of IIdentifier).
                                                Where(Function(identifier) identifier.Parts.Count = 2).
                                                Select(Function(identifier) identifier.Parts.First).
                                                Distinct
                For Each columnAlias In columnAliases
                    If Not .ContainsKey(columnAlias) Then .Add(columnAlias, New List(Of IExpression))
                    .Item(columnAlias).Add(predicate)
                Next
            Next
        End With
    End Sub

End Class
