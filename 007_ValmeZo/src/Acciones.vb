Imports Sydadex.Sql
Imports ValmeZo.Language
Imports ValmeZo.Language.Literals

#Region "Control"

<SDL("LET")>
<Category("Programación")>
Public Class LetAction
    Inherits EngineAction

#Region "Propiedades"
    ''' <summary>
    ''' Query que genera las columnas a considerar
    ''' </summary>
    Public Property Data As ICronoConsulta

    ''' <summary>
    ''' Conjunto de operaciones a ejecutar con la fila obtenida
    ''' </summary>
    <Content>
    Public Property Actions As IEnumerable(Of EngineAction)
#End Region

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)

        If Data Is Nothing Then Throw New NullReferenceException(NullDataVariablesExceptionMessage)
        If Actions Is Nothing Then Throw New NullReferenceException(NullActionsToExecuteExceptionMessage)

        logger.WriteLine(ExecutingTheQuery)
        Dim t = Data.Execute(engine)
        logger.WriteLine(String.Format(RowsHaveBeenObtainedParameter, t.Rows.Count))

        ' Zero rows and several rows both throw, so the nested actions never start. For example, a
        ' query returning 3 rows fails with the count 3 in the message.
        If t.Rows.Count = 0 Then Throw New CronoException(QueryResultEmptyMustBeSingleRowExceptionMessage)
        If t.Rows.Count > 1 Then Throw New CronoException(String.Format(QueryResultMoreThanOneRowMustBeSingleRowExceptionMessage, t.Rows.Count))

        ' The single row and a callback that runs the nested actions are both handed to
        ' StackRowAndExecute.
        engine.StackRowAndExecute(t.Rows(0), Sub() Actions.Execute(engine))

    End Sub

End Class

#End Region

#Region "State"

<SDL("STATUS")>
<Category("Obsoleto")>
Friend Class StatusAction
    Inherits EngineAction

    Protected Overrides Sub Invoke(jobEngine As EngineContext, logger As CronoLogger)
        logger.WriteLine(jobEngine.CronoSerialize)
    End Sub

End Class

<SDL("TO DO")>
<Category("Obsoleto")>
Public Class ToDoAction
    Inherits EngineAction

    Property Name As String

    ''' <summary>
    ''' The empty body means invoking this action has no effect.
    ''' </summary>
    Protected Overrides Sub Invoke(jobEngine As EngineContext, logger As CronoLogger)
    End Sub

End Class

#End Region

<Description("JSON TABLE")>
Public Class CmlJsonTableConverter
    Inherits CmlConverter

    Public Sub New(element As ICmlElement)

        MyBase.New(element)

        ' Without a Data attribute, Data stays Nothing.
        If Me.Element.Attributes.ContainsKey("Data") Then
            Me.Data = CreateFrom(GetType(IExpression(Of DataTable)), Me.Element.Attributes("Data"), Nothing)
        End If

    End Sub

    Property Data As IExpression(Of DataTable)

    Public Overrides Function Evaluate(engine As EngineContext) As IEnumerable(Of Xml.Linq.XNode)
        ' The whole table becomes one JSON string, returned as a single text node.
        Dim r = JsonConverter.Convert(Data.Evaluate(engine))
        Return {New Xml.Linq.XText(r)}
    End Function

End Class
