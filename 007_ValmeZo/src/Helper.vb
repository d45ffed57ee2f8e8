Imports Sydadex.Sql

Public MustInherit Class Helper
    Implements Sql.IStatic

#Region "Constants"

    Public Const SydadexSiteMark As String = "sydadex.site"
    Public Const SydadexTemplateMark As String = "sydadex.template"

    Public Const DirectorySnapshotMark As String = "DirectorySnapshot.txt"

#End Region

#Region "Methods"
    ''' <summary>
    ''' Tries the action up to 50 times and sleeps delayMiliseconds after each failure. If every
    ''' attempt fails, it throws an SydadexException that wraps the last exception. With the default
    ''' delay, that adds up to about 2.5 seconds of sleeping.
    ''' </summary>
    Public Shared Sub TryUntilSuccess(action As Action, Optional delayMiliseconds As Integer = 50)
        Dim iterations As Integer = 50
        Dim executed As Boolean = False
        Dim iteration As Integer = 0
        Dim excepcion As Exception = Nothing

        While Not executed AndAlso iterations > iteration
            Try
                action.Invoke
                executed = True
            Catch e As Exception
                excepcion = e
                Threading.Thread.Sleep(delayMiliseconds)
            Finally
                ' Counts every attempt, whether it succeeded or failed, so the loop stops after 50
                ' attempts.
                iteration += 1
            End Try
        End While

        If Not executed Then _
            Throw New SydadexException(Language.Literals.CouldNotExecuteActionCorrectlyMaxIterationCount, excepcion, False)
    End Sub

    ''' <summary> Nulls by default, this type can be omitted
    ''' if in future framework versions this works well in C#:
    ''' let x :Nullable<bool> = null;
    ''' if (x ?? true) foo() else bar()
    ''' </summary>
    Public Shared Function FalseIfNull(nullable As Boolean?) As Boolean
        Return Coalesce(nullable, false)
    End Function
    
    Public Shared Function TrueIfNull(nullable As Boolean?) As Boolean
        Return Coalesce(nullable, true)
    End Function

    ''' <summary>
    ''' More flexible way than lambda expression, allows to evaluate and return value in a single expression.
    ''' </summary>
    Public Shared Function SetAndReturn(Of T)(ByRef variable As T, value As T) As T
        variable = value
        Return value
    End Function

    ''' <summary>
    ''' Checks the predicate every 100 ms and has no timeout; it returns only once the predicate is
    ''' true.
    ''' </summary>
    Public Shared Sub WaitUntilTrue(predicate as Func(of boolean))
        Do Until predicate.Invoke()
            Threading.Thread.Sleep (100)
        loop
    End Sub


    ''' <summary> 
    ''' Coalesce operator "??" is implemented since C# 2: a ?? else b, and more if-like expressions have been implemented with ternary operator "?:" since C# 7: expr ? a : b
    ''' Should check more functional if-like methods, but this is works just fine for my needs. 
    ''' </summary>
    Public Shared Function Coalesce(Of T)(valor1 As T, valor2 As T) As T
        ' If() returns valor1 unless it is Nothing; for example, Coalesce(CType(Nothing,
        ' Boolean?), True) gives True.
        Return If(valor1, valor2)
    End Function

    ''' <summary>
    ''' Returns to the caller at the first await and does not wait for the action to finish.
    ''' </summary>
    Public Shared Async Sub RunInBackground(action As Action)
        await Task.run(action)
    End Sub
#End Region


End Class
