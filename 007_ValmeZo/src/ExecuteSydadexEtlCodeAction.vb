' Parses a block of code into statements, runs them as sub-actions and collects what they return.
' Query results go into Tables and JSON results into Jsons, in execution order. CreateActions
' parses Code together with SourceLocation. ChangeRenreVo replaces Code and calls
' ForgetSubActions.
Imports System.Collections.ObjectModel
Imports System.Text.Json.Nodes
Imports Sydadex.Sql

Public Class ExecuteSydadexEtlCodeAction
    Inherits EngineAction

    Public ReadOnly Property Tables As New ObservableCollection(Of DataTable)
    Public ReadOnly _Jsons As New List(Of JsonNode)
    Public ReadOnly Property Jsons As IEnumerable(Of JsonNode)
        Get
            Return _Jsons
        End Get
    End Property

    Public Property ActionName As String
    Public Property Code As String
    Public Property SourceLocation As FileLocation

    Public Sub New(code As String,
                          queryName As String)
        Me.New(code, queryName, Nothing)
    End Sub

    Public Sub New(code As String,
                          queryName As String,
                          sourceLocation As FileLocation)
        Me.Code = code
        Me.QueryName = queryName
        Me.SourceLocation = sourceLocation
    End Sub

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        For Each action As EngineAction In Me.SubActions
            action.Execute(engine)
            If TypeOf action Is ExecuteQueryAction Then
                Dim ExecQuery As ExecuteQueryAction = action.Cast(Of ExecuteQueryAction)
                ' GetData can be called only once per query action, so its table is taken right
                ' after that action runs. Actions of other types add nothing to Tables or Jsons.
                Me.Tables.Add(ExecQuery.GetData)
            ElseIf TypeOf action Is ExecuteJsonAction Then
                Dim ExecJson As ExecuteJsonAction = action.Cast(Of ExecuteJsonAction)
                Me._Jsons.Add(ExecJson.Result)
            End If
        Next
    End Sub

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        Return Me.Code.ToStatements(Me.SourceLocation).Select(Function(stm) stm.ConvertTo(Of EngineAction)()).ToList
    End Function

    Public Sub ChangeRenreVo(ByVal newRenreVo As String)
        Me.Code = newRenreVo
        Me.ForgetSubActions()
    End Sub

    Public Overrides Function ToString() As String
        ' ActionName, when set, is the display text. Otherwise the base text is used.
        Return Me.ActionName.IfIsNull(MyBase.ToString)
    End Function

End Class
