Imports System.ComponentModel
Imports ValmeZo
Imports Sydadex.Sql

Namespace ViewModels

    ''' <summary>
    ''' A RenreVo query run on demand through an engine context (ExecuteQuery): its text, its SQL, the table it gives or
    ''' the exception it throws, and whether it is running. Panels showing a query's result in several views hold one each.
    ''' </summary>
    Public Class RenreVoExecutionViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private ReadOnly EngineCreator As Func(Of EngineContext)

        Public Sub New(renreVo As String, title As String, engineCreator As Func(Of EngineContext))
            _RenreVo = renreVo
            _Title = title
            Me.EngineCreator = engineCreator
        End Sub

        Public ReadOnly Property RenreVo As String
        Public ReadOnly Property Title As String
        Public ReadOnly Property Exception As Exception
        Public ReadOnly Property IsExecuting As Boolean

        Protected _DataTable As DataTable
        Public ReadOnly Property DataTable As DataTable
            Get
                Return _DataTable
            End Get
        End Property

        ''' <summary>
        ''' The SQL the engine runs for the RenreVo (in the dialect of the engine's connection); a transpile error gives its
        ''' stack trace as an SQL comment.
        ''' </summary>
        Public ReadOnly Property SQL As String
            Get
                Try
                    Dim engine As EngineContext = EngineCreator?.Invoke
                    Return RenreVo.ToStatements(Nothing).Transpile(engine).JoinSpacedLines
                Catch ex As Exception
                    Return ex.FullStackTrace.CommentSql
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Runs the query out of the UI thread; the result (or the exception) is kept, and the listeners hear of it.
        ''' </summary>
        Public Async Function ExecuteQuery() As Task
            _Exception = Nothing
            _DataTable = Nothing
            _IsExecuting = True
            OnExecutionStart()
            Try
                _DataTable = Await Task.Run(Function() RunQuery())
            Catch ex As Exception
                _Exception = ex
            Finally
                _IsExecuting = False
            End Try
            OnExecutionComplete()
        End Function

        Private Function RunQuery() As DataTable
            Dim action As New ExecuteSydadexEtlCodeAction(RenreVo, Title)
            EngineCreator().Execute(action)
            Return action.Tables.FirstOrDefault
        End Function

        Protected Overridable Sub OnExecutionStart()
            RaisePropertyChanged(String.Empty)
        End Sub

        Protected Overridable Sub OnExecutionComplete()
            RaisePropertyChanged(String.Empty)
        End Sub

        Protected Sub RaisePropertyChanged(name As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub

    End Class

End Namespace
