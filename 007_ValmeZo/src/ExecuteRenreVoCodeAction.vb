' Runs SQL code as actions built from its parsed instructions, optionally against its own data
' source. CreateActions maps each parsed instruction to a control-structure action, a query action
' or a plain instruction action. Invoke walks SubActions and runs query actions directly,
' collecting their tables in Tables; every other action goes through the engine. The engine's
' connection is swapped for the run and restored afterwards.
Imports System.Collections.ObjectModel
Imports Sydadex.Sql

Public Class ExecuteRenreVoCodeAction
    Inherits EngineAction

    Public Property Code As SqlString

    Public Property Connection As IDataSource

    Public Property Description As String
    ''' <summary>
    ''' Gets one table per query action run, in order, and is never cleared here, so repeated runs
    ''' keep appending.
    ''' </summary>
    Public ReadOnly Tables As New ObservableCollection(Of DataTable)

    Public Sub New(sqlCode As String, Optional conn As IDataSource = Nothing)

        Me.Code = sqlCode
        Me.Connection = conn
    End Sub

    Public Sub New(sqlCode As SqlString, Optional conn As IDataSource = Nothing)

        Me.Code = sqlCode
        Me.Connection = conn
    End Sub

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)

        ' The engine's source is replaced only when this action has its own, and Finally puts it
        ' back even when an action throws.
        Dim ds As IDataSource = engine.Connection
        If Me.Connection IsNot Nothing Then
            engine.Connection = Me.Connection
        End If

        Try
            For Each action In Me.SubActions
                If TypeOf action Is ExecuteQueryAction Then
                    ' Query actions bypass engine.Execute so their result table can be taken
                    ' directly.
                    Dim dt As DataTable = ExecuteQueryAction.ExecuteQuery(DirectCast(action, ExecuteQueryAction), engine)
                    Me.Tables.Add(dt)
                Else
                    engine.Execute(action)
                End If
            Next
        Finally
            engine.Connection = ds
        End Try

    End Sub

    ''' <summary>
    ''' A derived class may supply its own instructions; if it returns Nothing, CreateActions yields
    ''' no actions.
    ''' </summary>
    Protected Overridable Function ParseCode() As IEnumerable(Of IInstruccion)

        Return Me.Code.ToInstructions()
    End Function

    Public Sub ChangeRenreVo(newRenreVo As String)

        Me.Code = newRenreVo
        Me.ForgetSubActions()
    End Sub

    Public Overrides Function ToString() As String

        If Me.Description.IsNullOrEmpty() Then
            Return MyBase.ToString()
        Else
            Return Me.Description
        End If

    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)

        Dim instructions As IEnumerable(Of IInstruccion) = Me.ParseCode()
        If instructions Is Nothing Then Exit Function

        For Each i As IInstruccion In instructions

            'Estrcutura de control
            If i.IsAction(Of EngineAction)() Then
                Yield i.ToAction(Of EngineAction)

                'consulta con o sin select_into
            ElseIf TypeOf i Is IQueryInstruction Then

                Yield New ExecuteQueryAction(DirectCast(i, SqlStm))

            Else

                'instruccion cualquiera
                Yield New ExecuteInstructionAction(i)
            End If

        Next

    End Function

End Class
