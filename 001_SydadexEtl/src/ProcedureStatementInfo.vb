' Wraps a CREATE PROCEDURE statement, read as ICreateProcedure, and passes on its main flag,
' loads, autonaming and body table. Llamadas gathers the names of the EXECUTE statements anywhere
' inside the body. AllProcedureInstruction follows those names through the project's procedure
' lookup, recursing, to collect the call tree once per procedure.
Imports ValmeZo
Imports Sydadex.Sql

<TipoCreate(InstructionType.CreateProcedure)>
Public Class ProcedureStatementInfo
    Inherits StatementInfo

    Public Sub New(file As SydadexFile, create As IStatement)
        MyBase.New(file, create)
    End Sub

    Public ReadOnly Property ProcedureInstruction As ICreateProcedure
        Get
            ' DirectCast throws InvalidCastException if the statement is not an ICreateProcedure;
            ' the TipoCreate attribute lists this kind only for CreateProcedure statements.
            Return DirectCast(Instruccion, ICreateProcedure)
        End Get
    End Property

    Public ReadOnly Property IsMain As Boolean
        Get
            Return ProcedureInstruction.IsMain
        End Get
    End Property

    Public ReadOnly Property Loads As IEnumerable(Of IEtlStatement)
        Get
            Return ProcedureInstruction.Loads.EmptyIfNull
        End Get
    End Property

    ''' <summary>Named after the table its body loads (009 then shows that table's commands).</summary>
    Public ReadOnly Property Autonamed As Boolean
        Get
            Return ProcedureInstruction.Autonamed.ByDefaultFalse
        End Get
    End Property

    Public ReadOnly Property BodyTableName As String
        Get
            Return ProcedureInstruction.BodyTableName
        End Get
    End Property

    ''' <summary>
    ''' The names of the procedures this one executes, in the order of its body.
    ''' </summary>
    Public ReadOnly Property Llamadas As IEnumerable(Of String)
        Get
            ' Executes without a main identifier are left out. A procedure executed twice is
            ' listed twice, and each read builds a new list.
            Return Instruccion.TodasSubinstrucciones.
                Where(Function(i) i.Type = InstructionType.Execute AndAlso i.MainIdentifier IsNot Nothing).
                Select(Function(i) i.MainIdentifier.FullName).ToList
        End Get
    End Property

    ''' <summary>
    ''' This procedure, then the project procedures it executes, at any depth, each once.
    ''' </summary>
    Public ReadOnly Property AllProcedureInstruction As IEnumerable(Of ICreateProcedure)
        Get
            Dim result As New List(Of ICreateProcedure)
            AddWithCalled(result)
            Return result
        End Get
    End Property

    Private Sub AddWithCalled(result As List(Of ICreateProcedure))
        ' Checking before adding ends cycles: if A executes B and B executes A, the second visit
        ' to A returns at once, and the result is A, B.
        If result.Contains(ProcedureInstruction) Then Return
        result.Add(ProcedureInstruction)
        For Each procName In Llamadas
            ' If BuscarProcedimiento gives Nothing for a name, ?. skips it, so executes of
            ' procedures the project cannot find add nothing to the result.
            Project.BuscarProcedimiento(procName)?.AddWithCalled(result)
        Next
    End Sub

    Public Overrides Function GetInstructionType() As String
        Return ValmeZo.Language.Literals.Procedure
    End Function
End Class
