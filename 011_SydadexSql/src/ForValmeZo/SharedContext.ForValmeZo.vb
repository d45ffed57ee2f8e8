' TranspileContext answers every ISharedContext member from its engine context when EngineContext
' is set, and from its own fields when it is not, so the same code works with and without an
' engine. SharedContext keeps all of these values itself and has no engine behind it.
' SaveVirtualStatement writes through whichever context it is given, keeping at most one virtual
' statement per name. TranspileContext.Of turns any ISharedContext into a TranspileContext,
' wrapping it as the EngineContext when needed.
Imports System.Runtime.CompilerServices

''' <summary>A file store of the environment (a named place where the engine keeps files).</summary>
Public Interface IFileStore
    Property Name As String
    Property Description As String
End Interface

''' <summary>The environment the engine runs in (ValmeZo's EtlEnvironment): its connections, replacements and file stores.</summary>
Public Interface IEtlEnvironment
    Property FileStores As IEnumerable(Of IFileStore)
    Property Connections As List(Of IDataSource)
    Property DefaultConnectionName As String
    Property Replacements As List(Of Replacement)
End Interface

''' <summary>
''' A statement that is not run on a data source but kept in the engine's context (a virtual view or
''' a declaration), where later statements find it by name.
''' </summary>
Public Interface IVirtualStatement
    Inherits IStatement
    ReadOnly Property Name As IIdentifier
    ReadOnly Property VirtualStatementType As InstructionType
End Interface

''' <summary>What the engine's context (ValmeZo's EngineContext) shares with the transpiler.</summary>
Partial Public Interface ISharedContext
    Property Environment As IEtlEnvironment
    Property NorterenId As String
    Property NorterenToken As String
    Sub AddVariable(variableName As String, value As Object)
    Sub AddVariable(key As String, expr As IExpression)
    Sub AddVariables(dic As ExpressionDictionary)
    ReadOnly Property ExpressionDictionary As ExpressionDictionary
    Property VirtualStatements As List(Of IVirtualStatement)
    Property SaveAllLogsInMemory As Boolean
    Property ForceNoAlter As Boolean
    Function GetConnectionByName(connectionName As String) As IDataSource
End Interface

Partial Public Class TranspileContext

    Private _Environment As IEtlEnvironment
    Public Property Environment As IEtlEnvironment Implements ISharedContext.Environment
        Get
            ' The direction is the reverse of the members below: a value set here wins, and the
            ' engine's is only a fallback while this one is Nothing. Setting Nothing brings the
            ' fallback back, and the result is Nothing when neither has one.
            Return If(_Environment, EngineContext?.Environment)
        End Get
        Set(value As IEtlEnvironment)
            _Environment = value
        End Set
    End Property

    Private _NorterenId As String
    Public Property NorterenId As String Implements ISharedContext.NorterenId
        Get
            Return If(_NorterenId, EngineContext?.NorterenId)
        End Get
        Set(value As String)
            _NorterenId = value
        End Set
    End Property

    Private _NorterenToken As String
    Public Property NorterenToken As String Implements ISharedContext.NorterenToken
        Get
            Return If(_NorterenToken, EngineContext?.NorterenToken)
        End Get
        Set(value As String)
            _NorterenToken = value
        End Set
    End Property

    ''' <summary>
    ''' Used only while EngineContext is Nothing. Variables added before an engine is set stay here,
    ''' and ExpressionDictionary no longer returns them once the engine is set.
    ''' </summary>
    Private ReadOnly OwnVariables As New ExpressionDictionary

    ''' <summary>Variables go to the engine when there is one; else they stay in this context.</summary>
    Public Sub AddVariable(variableName As String, value As Object) Implements ISharedContext.AddVariable
        ' Without an engine the value is wrapped by Expression.Create and passed to the
        ' IExpression overload, so both overloads end up in OwnVariables.
        If EngineContext IsNot Nothing Then EngineContext.AddVariable(variableName, value) Else AddVariable(variableName, Expression.Create(value))
    End Sub

    Public Sub AddVariable(key As String, expr As IExpression) Implements ISharedContext.AddVariable
        ' Assigning through the indexer replaces an earlier value under the same key rather than
        ' failing on the duplicate.
        If EngineContext IsNot Nothing Then EngineContext.AddVariable(key, expr) Else OwnVariables(key) = expr
    End Sub

    Public Sub AddVariables(dic As ExpressionDictionary) Implements ISharedContext.AddVariables
        If EngineContext IsNot Nothing Then
            EngineContext.AddVariables(dic)
        ElseIf dic IsNot Nothing Then
            For Each pair In dic
                OwnVariables(pair.Key) = pair.Value
            Next
        End If
    End Sub

    Public ReadOnly Property ExpressionDictionary As ExpressionDictionary Implements ISharedContext.ExpressionDictionary
        Get
            ' If the engine gives no dictionary (Nothing), the If falls back to OwnVariables, even
            ' though an engine is set.
            Return If(EngineContext?.ExpressionDictionary, OwnVariables)
        End Get
    End Property

    Private _VirtualStatements As List(Of IVirtualStatement)
    Public Property VirtualStatements As List(Of IVirtualStatement) Implements ISharedContext.VirtualStatements
        Get
            ' With an engine, its list is read and written and _VirtualStatements is left
            ' untouched. Without one, the field starts as Nothing until something sets it, so
            ' callers must allow for Nothing.
            If EngineContext IsNot Nothing Then Return EngineContext.VirtualStatements
            Return _VirtualStatements
        End Get
        Set(value As List(Of IVirtualStatement))
            If EngineContext IsNot Nothing Then EngineContext.VirtualStatements = value Else _VirtualStatements = value
        End Set
    End Property

    Private _SaveAllLogsInMemory As Boolean
    Public Property SaveAllLogsInMemory As Boolean Implements ISharedContext.SaveAllLogsInMemory
        Get
            ' Both flags are read and written only on the engine when there is one. A value set
            ' here before the engine was attached is not carried over to it.
            Return If(EngineContext Is Nothing, _SaveAllLogsInMemory, EngineContext.SaveAllLogsInMemory)
        End Get
        Set(value As Boolean)
            If EngineContext IsNot Nothing Then EngineContext.SaveAllLogsInMemory = value Else _SaveAllLogsInMemory = value
        End Set
    End Property

    Private _ForceNoAlter As Boolean
    Public Property ForceNoAlter As Boolean Implements ISharedContext.ForceNoAlter
        Get
            Return If(EngineContext Is Nothing, _ForceNoAlter, EngineContext.ForceNoAlter)
        End Get
        Set(value As Boolean)
            If EngineContext IsNot Nothing Then EngineContext.ForceNoAlter = value Else _ForceNoAlter = value
        End Set
    End Property

    ''' <summary>The engine's connection of that name; without an engine, the context's data source of that name.</summary>
    Public Function GetConnectionByName(connectionName As String) As IDataSource Implements ISharedContext.GetConnectionByName
        If EngineContext IsNot Nothing Then Return EngineContext.GetConnectionByName(connectionName)
        ' The first data source whose name matches through EsEquivalente wins. The result is
        ' Nothing when none matches.
        Return DataSources.EmptyIfNull.FirstOrDefault(Function(d) d.Name.EsEquivalente(connectionName))
    End Function

End Class

Public Module ExtensionesDeVirtualStatement

    ''' <summary>Keeps a virtual statement in the context (replacing one of the same name), where later statements find it.</summary>
    <Extension> Public Sub SaveVirtualStatement(stm As IStatement, context As ISharedContext)
        Dim virtualStm = TryCast(stm, IVirtualStatement)
        ' Statements that are not virtual, and calls without a context, are ignored without error.
        If virtualStm Is Nothing OrElse context Is Nothing Then Return
        ' The list is created on first use. Through a TranspileContext over an engine, this setter
        ' stores the new list on the engine.
        If context.VirtualStatements Is Nothing Then context.VirtualStatements = New List(Of IVirtualStatement)
        ' Removing before adding keeps one entry per name, and the newest goes last. For example,
        ' saving view dbo.V twice leaves only the second one. Two Nothing names count as
        ' equivalent, so they also replace each other.
        context.VirtualStatements.RemoveAll(Function(v) v.Name.EsEquivalente(virtualStm.Name))
        context.VirtualStatements.Add(virtualStm)
    End Sub

End Module

Partial Friend Class SharedContext

    Property Environment As IEtlEnvironment Implements ISharedContext.Environment
    Property NorterenId As String Implements ISharedContext.NorterenId
    Property NorterenToken As String Implements ISharedContext.NorterenToken
    Property VirtualStatements As List(Of IVirtualStatement) Implements ISharedContext.VirtualStatements
    Property SaveAllLogsInMemory As Boolean Implements ISharedContext.SaveAllLogsInMemory
    Property ForceNoAlter As Boolean Implements ISharedContext.ForceNoAlter
    ''' <summary>
    ''' Created once with the object and never replaced, so every AddVariable call writes into the
    ''' same dictionary.
    ''' </summary>
    ReadOnly Property ExpressionDictionary As New ExpressionDictionary Implements ISharedContext.ExpressionDictionary

    Sub AddVariable(variableName As String, value As Object) Implements ISharedContext.AddVariable
        ' Wraps the value the same way TranspileContext does when it has no engine.
        AddVariable(variableName, Expression.Create(value))
    End Sub

    Sub AddVariable(key As String, expr As IExpression) Implements ISharedContext.AddVariable
        ExpressionDictionary(key) = expr
    End Sub

    Sub AddVariables(dic As ExpressionDictionary) Implements ISharedContext.AddVariables
        ' A Nothing dictionary adds nothing. Existing keys are overwritten one pair at a time.
        If dic Is Nothing Then Return
        For Each pair In dic
            ExpressionDictionary(pair.Key) = pair.Value
        Next
    End Sub

    Function GetConnectionByName(connectionName As String) As IDataSource Implements ISharedContext.GetConnectionByName
        Return DataSources.EmptyIfNull.FirstOrDefault(Function(d) d.Name.EsEquivalente(connectionName))
    End Function

End Class

Partial Public Class TranspileContext

    ''' <summary>The context itself when it is a TranspileContext; else a TranspileContext over it (Nothing for Nothing).</summary>
    Public Shared Function [Of](context As ISharedContext) As TranspileContext
        ' Returning an existing TranspileContext as it is avoids wrapping one inside another.
        If context Is Nothing Then Return Nothing
        ' The new wrapper's own fields are all empty. Every member therefore reads through to the
        ' given context, including Environment and the Norteren values, which fall back to it.
        Return If(TryCast(context, TranspileContext), New TranspileContext With {.EngineContext = context})
    End Function

End Class
