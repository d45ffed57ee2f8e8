' Runs one deployment phase by taking from the parent project's statements those whose Type equals
' this phase's InstructionType, in file order, and executing each as an ExecuteInstructionAction.
Imports ValmeZo
Imports Sydadex.Sql

Public Class DeployStepAction
    Inherits EngineAction

    Private Readonly InstructionType As InstructionType
    Private Readonly DeployProject As DeployProjectAction

    Public Overrides Sub Invoke(engine As EngineContext)
        SubActions().Execute(engine)
    End Sub

    Public Sub New(deploy As DeployProjectAction, insType As InstructionType)
        Me.InstructionType = insType
        DeployProject = deploy
    End Sub

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        Return DeployProject.Instructions.
            Where(Function(i) i.Type = InstructionType).
            Select(Of ExecuteInstructionAction)(Function(i) New ExecuteInstructionAction(i)).ToList
    End Function

    Public Overrides Function ToString() As String
        ' Keeps only the text after the last dot of the type's name, or the whole name when it has
        ' no dot.
        Return InstructionType.ToString.Split(".").Last
    End Function

End Class
