' Parses every deploy file of a project into one statement list when constructed, then runs that
' list in fixed phases. Each phase is a DeployStepAction that filters the shared list by
' instruction type, apart from the procedures phase, which DeployProceduresAction orders by table
' references. Phases run in list order: database, schema, table, type, load, copy, index, table
' creation, raw and view, then procedures, then data.
Imports ValmeZo
Imports Sydadex.Sql

Public Class DeployProjectAction
    Inherits EngineAction

    Private Readonly Project As Proyecto
    ''' <summary>
    ''' Shared with DeployStepAction and DeployProceduresAction, which each read their own slice;
    ''' statements keep file order.
    ''' </summary>
    Friend ReadOnly Instructions As List(Of IStatement)

    Public Sub New(pyto As Proyecto)
        Project = pyto

        Dim statements = New List(Of IStatement)
        For Each file In Project.DeployFiles
            Try
                Dim instrucs = pyto.GetStatements(file.ReadAllText, file.ToFileLocation)
                statements.AddRange(instrucs)
            Catch ex As Exception
                ' A parse failure aborts the whole constructor, and the message gets the failing
                ' file's full path.
                Throw New CronoException(ValmeZo.Language.Literals.AnErrorOccurredWhileReadingTheFile &
                                         $" ({file.FullName})", ex, False)
            End Try
        Next
        Me.Instructions = statements
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        SubActions().Execute(engine)
    End Sub

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        ' Procedures sit between views and data, so they are created after the objects they use
        ' and before data loading.
        Dim proceduresDeployment As New DeployProceduresAction(Me)
        Dim list = New List(Of EngineAction) From {
            New DeployStepAction(Me, InstructionType.DatabaseDeployment),
            New DeployStepAction(Me, InstructionType.SchemaDeployment),
            New DeployStepAction(Me, InstructionType.TableDeployment),
            New DeployStepAction(Me, InstructionType.TypeDeployment),
            New DeployStepAction(Me, InstructionType.TableLoadDeployment),
            New DeployStepAction(Me, InstructionType.TableCopyDeployment),
            New DeployStepAction(Me, InstructionType.IndexDeployment),
            New DeployStepAction(Me, InstructionType.TableCreationDeployment),
            New DeployStepAction(Me, InstructionType.RawDeployment),
            New DeployStepAction(Me, InstructionType.ViewDeployment),
            proceduresDeployment,
            New DeployStepAction(Me, InstructionType.DataDeployment)
        }
        ' Phases with no matching statements are left out, so empty steps never appear or run.
        Return list.Where(Function(i) Not i.SubActions.IsEmpty)
    End Function

    Public Overrides Function ToString() As String
        Return ValmeZo.Language.Literals.DeployProject
    End Function

End Class
