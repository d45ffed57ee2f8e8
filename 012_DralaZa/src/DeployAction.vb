' Base class for deployment steps run by an engine. Invoke does nothing for fake actions.
' Otherwise it first validates the whole tree of deploy sub-actions through CheckAllStatus and
' then runs the subclass's InvokeDeploy. ToString adds a marker to fake actions, and the
' environment helpers fetch a fresh DeployEnvironment from DeployContext on every access.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO

Public MustInherit Class DeployAction
    Inherits EngineAction

    ''' <summary>
    ''' Set only after this action and all its deploy sub-actions pass their checks. If a
    ''' CheckStatus throws, it stays False and the next call checks again.
    ''' </summary>
    Private Checked As Boolean = False

    Public NotOverridable Overrides Sub Invoke(engine As EngineContext)

        If IsFake() Then Exit Sub

        CheckAllStatus(engine)

        InvokeDeploy(engine)

    End Sub

    ''' <summary>
    ''' Normalmente se invoca de forma automática al principio cuando se ejecuta una acción.
    ''' </summary>
    ''' <param name="engine"></param>
    Public Sub CheckAllStatus(engine As EngineContext)

        If Checked Then Exit Sub

        CheckStatus(engine)

        If SubActions IsNot Nothing Then

            ' Depth-first, parent before children. Fake sub-actions are checked too, and each
            ' one's own flag gets set, so its later Invoke skips the check.
            For Each subf In SubActions()

                Dim deploy = subf.TryCast(Of DeployAction)

                If deploy IsNot Nothing Then

                    deploy.CheckAllStatus(engine)

                End If

            Next

        End If

        Checked = True

    End Sub

    Protected MustOverride Sub InvokeDeploy(engine As EngineContext)
    Public Overridable Sub CheckStatus(engine As EngineContext)

    End Sub

    Public Overridable Function ShortDescription() As String

        Return Me.GetType.ToString

    End Function

    Public NotOverridable Overrides Function ToString() As String

        If IsFake() Then

            Return ShortDescription() & " (FAKE)"

        Else

            Return ShortDescription()

        End If

    End Function

    Public Overridable Function IsFake() As Boolean

        Return False

    End Function

    Public Function DeployEnvironment() As DeployEnvironment

        Return DeployContext.Enviroment

    End Function

    Public ReadOnly Property DeployDatabase As IDataSource
        Get

            Return DeployEnvironment.DeployDatabase

        End Get
    End Property

    Public ReadOnly Property TestResultsDirectory As DirectoryInfo
        Get

            Return DeployEnvironment.TestResultsDirectory

        End Get
    End Property

End Class
