' Base for deployment steps. Invoke first runs a status check over this action and every
' sub-action that is itself a DeployAction, then runs the subclass's InvokeDeploy. When IsFake
' returns True, both steps are skipped. The environment and the deploy database are read through
' DeployContext each time they are accessed.
Imports ValmeZo.Language
Imports Sydadex.Sql

Public MustInherit Class DeployAction : Inherits EngineAction

    ''' <summary>
    ''' This flag is set after the first CheckAllStatus, so repeated calls, or a sub-action reached
    ''' again from another parent, do not repeat CheckStatus.
    ''' </summary>
    Private Checked As Boolean = False
    Public NotOverridable Overrides Sub Invoke(engine As EngineContext)
        If IsFake() Then Return
        CheckAllStatus(engine)
        InvokeDeploy(engine)
    End Sub
    Protected MustOverride Sub InvokeDeploy(engine As EngineContext)

    Public Sub CheckAllStatus(engine As EngineContext)
        If Not Checked Then
            CheckStatus(engine)
            If SubActions IsNot Nothing Then
                For Each i In SubActions()
                    ' Sub-actions that are not DeployAction are skipped; deploy sub-actions check
                    ' their own subtree recursively.
                    Dim j As DeployAction = TryCast(i, DeployAction)
                    j?.CheckAllStatus(engine)
                Next
            End If
        End If
        Checked = True
    End Sub
    Public Overridable Sub CheckStatus(engine As EngineContext)
    End Sub

    Public Overridable Function IsFake() As Boolean
        Return False
    End Function

    Function DeployEnvironment() As DeployEnvironment
        Return Common.DeployContext.Enviroment
    End Function
    ReadOnly Property DeployDatabase As IDataSource
        Get
            Return DeployContext.Config.DeployDatabase
        End Get
    End Property

End Class
