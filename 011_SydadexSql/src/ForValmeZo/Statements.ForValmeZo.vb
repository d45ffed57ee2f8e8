Imports System.Runtime.CompilerServices

''' <summary>What the engine shows for a statement (ValmeZo's actions name themselves after it).</summary>
Partial Public Interface IStatement
    ''' <summary>A name given to the statement (a query's name); else its kind and main object, such as "CREATE TABLE dbo.Items".</summary>
    Property Description As String
End Interface

Partial Public MustInherit Class SqlStm

    Private _Description As String
    Public Property Description As String Implements IStatement.Description
        Get
            If _Description IsNot Nothing Then Return _Description
            Return StatementDescription(StatementType(), TryCast(Me, IStatement)?.MainIdentifier)
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Friend Shared Function StatementDescription(type As String, id As IIdentifier) As String
        If id Is Nothing Then Return type
        Return $"{type} {id.FullName}".Trim
    End Function

End Class

Partial Public MustInherit Class ActionStatement

    Private _Description As String
    Public Property Description As String Implements IStatement.Description
        Get
            If _Description IsNot Nothing Then Return _Description
            Return SqlStm.StatementDescription(Type.DescriptionAttribute, TryCast(Me, IStatement).MainIdentifier)
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

End Class

''' <summary>What ValmeZo reads off a query statement (its result columns, its first table).</summary>
Partial Public Interface IQueryStatement
    ReadOnly Property Columns As IEnumerable(Of ISydadexColumn)
    ReadOnly Property FirstTableAliasName As String
End Interface

''' <summary>A SELECT (or a UNION of them) as a statement is a query statement: the query it runs is itself.</summary>
Partial Friend Class UnionStatement
    Implements IQueryStatement

    Private ReadOnly Property IQueryStatement_Query As IQueryStatement Implements IQueryStatement.Query
        Get
            Return Me
        End Get
    End Property

    Private ReadOnly Property IQueryStatement_Columns As IEnumerable(Of ISydadexColumn) Implements IQueryStatement.Columns
        Get
            Return DirectCast(Me, ISydadexConsulta).Columns
        End Get
    End Property

    Private ReadOnly Property IQueryStatement_FirstTableAliasName As String Implements IQueryStatement.FirstTableAliasName
        Get
            Return SelectStatement()?.FirstTableAliasName
        End Get
    End Property

End Class

Partial Friend Class SelectDynamicStm

    Private ReadOnly Property IQueryStatement_Columns As IEnumerable(Of ISydadexColumn) Implements IQueryStatement.Columns
        Get
            Return Query?.Columns
        End Get
    End Property

    Private ReadOnly Property IQueryStatement_FirstTableAliasName As String Implements IQueryStatement.FirstTableAliasName
        Get
            Return Query?.FirstTableAliasName
        End Get
    End Property

End Class

Public Module ExtensionesDeIEtlStatement

    ''' <summary>The query the load reads from (its source's query).</summary>
    <Extension> Public Function QueryStatement(etl As IEtlStatement) As ISydadexConsulta
        Return etl?.Source?.Query
    End Function

    ''' <summary>The name of the kind of load, as the ETL statement writes it.</summary>
    <Extension> Public Function EtlTypeDescription(t As EtlType) As String
        Return EtlStatement.TipoEtl(t)
    End Function

End Module

Public Module ExtensionesDeIQueryStatementForValmeZo

    ''' <summary>Where the statement was read from (its IWithSourceLocation), or Nothing.</summary>
    <Extension> Public Function SourceFileLocation(stm As IQueryStatement) As ISharedLocation
        Return TryCast(stm, IWithSourceLocation)?.SourceFileLocation
    End Function

    ''' <summary>The object of type T that the SDL text at the address describes.</summary>
    <Extension> Public Function SydadexDeserialize(Of T)(uri As Uri) As T
        Return uri.DownloadString.SydadexDeserialize(Of T)
    End Function

End Module

Public Module ExtensionesDeCodigoForValmeZo

    ''' <summary>The top-level statements of the RenreVo code, in text order.</summary>
    <Extension> Public Function ToInstructions(code As SqlString) As IEnumerable(Of IInstruccion)
        If code?.SQL Is Nothing Then Return New IInstruccion() {}
        Dim program = code.SQL.ParseScript
        Return If(TypeOf program Is Programa, program.Items, {program}).ToList
    End Function

    ''' <summary>The query statement of a query expression ((SELECT ...) or a SELECT), or Nothing.</summary>
    <Extension> Public Function Query(expr As IExpression) As IQueryStatement
        If Not expr.IsQuery Then Return Nothing
        Dim content = expr.ToExpressionPropia.ExpressionUnaryContent
        Dim sel = If(TryCast(content, SelectStm), TryCast(content, SubqueryValue)?.SelectStatement)
        If sel Is Nothing Then Return Nothing
        Return If(TryCast(sel.Padre, IQueryStatement), TryCast(sel.RenreVo.ToStatements.FirstOrDefault, IQueryStatement))
    End Function

End Module

Partial Friend Class SubqueryValue
    Friend ReadOnly Property SelectStatement As SelectStm
        Get
            Return Subquery
        End Get
    End Property
End Class

Public Module ExtensionesDeStringForValmeZo

    ''' <summary>Sets on the instance the properties the SDL text assigns (CronoDeserializeInto, as ValmeZo names it).</summary>
    <Extension> Public Sub SydadexDeserializeInto(text As String, instancia As Object)
        text.CronoDeserializeInto(instancia)
    End Sub

    ''' <summary>The one statement of the RenreVo text; Nothing when it is not exactly one readable statement.</summary>
    <Extension> Public Function TryToStatement(renreVo As String) As IStatement
        Try
            Dim statements = renreVo.ToStatements.ToList
            Return If(statements.Count = 1, statements.Single, Nothing)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module

Public Module ExtensionesDeICreateProcedure

    ''' <summary>The model of a load procedure: the one table its body loads (BodyTableName), or Nothing.</summary>
    <Extension> Public Function Model(proc As ICreateProcedure) As IIdentifier
        Dim name = proc?.BodyTableName
        If name Is Nothing Then Return Nothing
        Return name.ToIdentifier
    End Function

End Module

Public Module ExtensionesDeISydadexColumnForValmeZo

    ''' <summary>The column is an asterisk: * or table.* (it stands for the columns of its tables).</summary>
    <Extension> Public Function IsAsterix(column As ISydadexColumn) As Boolean
        Dim code = column?.Expression?.RenreVo?.Trim
        Return code IsNot Nothing AndAlso (code = "*" OrElse code.EndsWith(".*"))
    End Function

End Module
