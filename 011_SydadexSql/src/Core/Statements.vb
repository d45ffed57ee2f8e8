' Statements and predicates that RenreVoParser builds, written from its rules (the token each
' constructor receives) and from the statements that read them.

''' <summary>
''' BEGIN ... END, or BEGIN TRY ... END TRY BEGIN CATCH ... END CATCH.
''' </summary>
Friend Class BlockStatement
    Inherits DMLStm
    Implements IBlock

    Friend ReadOnly Content As StatementList
    Friend ReadOnly CatchContent As StatementList

    Sub New(content As StatementList)
        MyBase.New(InstructionType.Block)
        Me.Content = content
    End Sub

    Sub New(content As StatementList, catchContent As StatementList)
        Me.New(content)
        Me.CatchContent = catchContent
        Me.IsTryCatch = True
    End Sub

    Public Property IsTryCatch As Boolean Implements IBlock.IsTryCatch

    Private ReadOnly Property IBlock_TryContent As IEnumerable(Of IInstruccion) Implements IBlock.TryContent
        Get
            Return If(Content?.Instrucciones, {})
        End Get
    End Property

    Private ReadOnly Property IBlock_CatchContent As IEnumerable(Of IInstruccion) Implements IBlock.CatchContent
        Get
            Return If(CatchContent?.Instrucciones, {})
        End Get
    End Property

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim sb As New Text.StringBuilder
        sb.AppendLine(If(IsTryCatch, "BEGIN TRY", "BEGIN"))
        If Content IsNot Nothing Then sb.AppendLine(Content.Code(config).Tabulado)
        If IsTryCatch Then
            sb.AppendLine("END TRY")
            sb.AppendLine("BEGIN CATCH")
            If CatchContent IsNot Nothing Then sb.AppendLine(CatchContent.Code(config).Tabulado)
            sb.Append("END CATCH")
        Else
            sb.Append("END")
        End If
        Return sb.ToString
    End Function
End Class

''' <summary>
''' A parameter of EXECUTE: [@name =] value.
''' </summary>
Friend Class ExecParam
    Inherits ScriptNode
    Friend ReadOnly Name As VariableName
    Friend ReadOnly Value As ExpressionUnary

    Sub New(name As VariableName, value As ExpressionUnary)
        Me.Name = name
        Me.Value = value
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If Name Is Nothing Then Return Value.Code(config)
        Return $"{Name.Code(config)}={Value.Code(config)}"
    End Function
End Class

Friend Class ExecuteParamList
    Inherits ScriptNodeList(Of ExecParam)

    Sub New()
    End Sub

    Sub New(item As ExecParam)
        MyBase.New(item)
    End Sub
End Class

''' <summary>
''' EXECUTE [@result =] procedure parameters.
''' </summary>
Friend Class ExecuteStm
    Inherits DMLStm
    Friend ReadOnly Result As VariableName
    Friend ReadOnly ProcedureName As ProcedureName
    Friend ReadOnly Parameters As ExecuteParamList

    Sub New(result As VariableName, procedure As ProcedureName, parameters As ExecuteParamList)
        MyBase.New(InstructionType.Execute, procedure)
        Me.Result = result
        Me.ProcedureName = procedure
        Me.Parameters = parameters
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        ' PostgreSQL and the dialects like it call a procedure as CALL name(parameters).
        If config.IsSql AndAlso Result Is Nothing AndAlso config.Dialect.CallsProcedures Then
            Dim arguments = If(Parameters Is Nothing OrElse Parameters.Count = 0, "", Parameters.Code(config).SQL)
            Return $"CALL {ProcedureName.Code(config).SQL}({arguments})"
        End If
        Dim sb As New Text.StringBuilder("EXECUTE ")
        If Result IsNot Nothing Then sb.Append($"{Result.Code(config)}=")
        sb.Append(ProcedureName.Code(config).SQL)
        If Parameters IsNot Nothing AndAlso Parameters.Count > 0 Then sb.Append(" " & Parameters.Code(config).SQL)
        Return sb.ToString
    End Function
End Class

''' <summary>
''' EXECUTE DYNAMIC query: runs the text the query returns.
''' </summary>
Friend Class ExecuteDynamicSqlStm
    Inherits DMLStm
    Friend ReadOnly Query As UnionStatement

    Sub New(query As UnionStatement)
        MyBase.New(InstructionType.ExecuteDynamicSql)
        Me.Query = query
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Return "EXECUTE DYNAMIC" & vbCrLf & Query.Code(config).SQL.Tabulado
    End Function
End Class

''' <summary>
''' ! object: declares a generic object.
''' </summary>
Public Class DeclareObjectStm
    Inherits SqlStm
    Friend ReadOnly GenericObject As GenericObjectValue

    Friend Sub New(obj As GenericObjectValue)
        MyBase.New(InstructionType.DeclareObject)
        Me.GenericObject = obj
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        If config.IsSql Then Return Nothing
        Return "!" & GenericObject.Code(config)
    End Function

    Public Function Value() As Object
        Return GenericObject.Value
    End Function
End Class

''' <summary>
''' DECLARE STRATEGY name ...
''' </summary>
Friend Class DeclareStrategyStatement
    Inherits SqlStm
    Friend ReadOnly Strategy As Strategy

    Sub New(strategy As Strategy)
        MyBase.New(InstructionType.DeclareStrategy, strategy.Name)
        Me.Strategy = strategy
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        If config.IsSql Then Return Nothing
        Return "DECLARE STRATEGY " & Strategy.Code(config)
    End Function
End Class

''' <summary>
''' TRUNCATE TABLE table
''' </summary>
Friend Class TruncateStatement
    Inherits DMLStm
    Friend ReadOnly Table As ScriptNode

    Sub New(table As ScriptNode)
        MyBase.New(InstructionType.Truncate, TryCast(table, Identifier))
        Me.Table = table
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Return "TRUNCATE TABLE " & Table.Code(config)
    End Function
End Class

''' <summary>
''' DELETE FROM table [WHERE ...]
''' </summary>
Friend Class DeleteStatement
    Inherits DMLStm
    Friend ReadOnly Table As TableIdentifierAsAlias
    Friend ReadOnly WhereClause As WhereClause

    Sub New(table As TableIdentifierAsAlias, where As WhereClause)
        MyBase.New(InstructionType.Delete)
        Me.Table = table
        Me.WhereClause = where
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim sb As New Text.StringBuilder($"DELETE FROM {Table.Code(config)}")
        If WhereClause IsNot Nothing Then sb.Append(vbCrLf & "WHERE " & WhereClause.Code(config).SQL)
        Return sb.ToString
    End Function
End Class

''' <summary>
''' COMPARE table [partition] WITH source: the rows that differ between both.
''' </summary>
Friend Class Compare
    Inherits DMLStm
    Friend ReadOnly Table As TableName
    Friend ReadOnly Partition As PartitionClause
    Friend ReadOnly Source As Source

    Sub New(table As TableName, partition As PartitionClause, source As Source)
        MyBase.New(InstructionType.Compare, table)
        Me.Table = table
        Me.Partition = partition
        Me.Source = source
    End Sub
End Class

''' <summary>
''' A comparison with a further bound on its right side: a &lt; b &lt; c is a &lt; b AND b &lt; c.
''' </summary>
Friend Class ComparisonAdditionalPredicate
    Inherits ScriptNode
    Friend ReadOnly Operation As String
    Friend ReadOnly Expression As Expression

    Sub New(operation As String, expression As Expression)
        Me.Operation = operation
        Me.Expression = expression
    End Sub
End Class

''' <summary>
''' The comparison the parser builds: a ComparisionsPredicate with an optional additional bound.
''' </summary>
Friend Class ComparisonPredicate
    Inherits ComparisionsPredicate
    Friend ReadOnly Additional As ComparisonAdditionalPredicate

    Sub New(useNot As Boolean, left As Expression, operation As String, right As ScriptNode)
        MyBase.New(useNot, left, operation, right)
    End Sub

    Sub New(useNot As Boolean, left As Expression, operation As String, right As ScriptNode, additional As ComparisonAdditionalPredicate)
        Me.New(useNot, left, operation, right)
        Me.Additional = additional
    End Sub

    Public Overrides Function ExpressionCode(config As Config) As String
        Dim code = MyBase.ExpressionCode(config)
        If Additional Is Nothing OrElse code Is Nothing Then Return code
        Return $"{code} AND {RightExpression.Code(config)}{Additional.Operation}{Additional.Expression.Code(config)}"
    End Function
End Class

''' <summary>
''' left [NOT] BETWEEN low AND high, each bound with its own kind (inclusive/exclusive).
''' </summary>
Friend Class BetweenPredicate
    Inherits Predicate
    Friend ReadOnly LowKind As Object
    Friend ReadOnly Low As Expression
    Friend ReadOnly HighKind As Object
    Friend ReadOnly High As Expression

    Sub New(left As Expression, useNot As Boolean, low As Expression, lowKind As Object, high As Expression, highKind As Object)
        MyBase.New(useNot)
        Me.LeftExpression = left
        Me.LowKind = lowKind
        Me.Low = low
        Me.HighKind = highKind
        Me.High = high
    End Sub

    Public Overrides Property [Operator] As OperatorType
        Get
            Return OperatorType.Between
        End Get
        Set(value As OperatorType)
        End Set
    End Property

    Public Overrides Function ExpressionCode(config As Config) As String
        Return $"{If(UseNot, "NOT ", "")}{LeftExpression.Code(config)} BETWEEN {Low.Code(config)} AND {High.Code(config)}"
    End Function
End Class

''' <summary>
''' left [NOT] IN (list)
''' </summary>
Friend Class InListPredicate
    Inherits Predicate
    Friend ReadOnly List As ExpressionList

    Sub New(left As Expression, useNot As Boolean, list As ExpressionList)
        MyBase.New(useNot)
        Me.LeftExpression = left
        Me.List = list
    End Sub

    Public Overrides Property [Operator] As OperatorType
        Get
            Return If(UseNot, OperatorType.NotIn, OperatorType.In)
        End Get
        Set(value As OperatorType)
        End Set
    End Property

    Public Overrides Function ExpressionCode(config As Config) As String
        Return $"{LeftExpression.Code(config)} {If(UseNot, "NOT IN", "IN")} ({List.Code(config)})"
    End Function
End Class

''' <summary>
''' [NOT] EXISTS (query)
''' </summary>
Friend Class ExistsPredicate
    Inherits Predicate
    Friend ReadOnly Query As ScriptNode

    Sub New(query As ScriptNode, useNot As Boolean)
        MyBase.New(useNot)
        Me.Query = query
    End Sub

    Public Overrides Property [Operator] As OperatorType
        Get
            Return OperatorType.None
        End Get
        Set(value As OperatorType)
        End Set
    End Property

    Public Overrides Function ExpressionCode(config As Config) As String
        Return $"{If(UseNot, "NOT ", "")}EXISTS ({vbCrLf}{Query.Code(config).SQL.TrimCrLf.Tabulado}{vbCrLf})"
    End Function
End Class

''' <summary>
''' CAST(value AS type)
''' </summary>
Friend Class CastValue
    Inherits Value
    Friend ReadOnly DataType As DataType
    Friend ReadOnly Expression As Expression

    Sub New(dataType As DataType, expression As Expression)
        Me.DataType = dataType
        Me.Expression = expression
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return $"CAST({Expression.Code(config)} AS {DataType.Code(config)})"
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {Expression}
    End Function
End Class

''' <summary>
''' CONVERT(type, value[, style])
''' </summary>
Friend Class ConvertValue
    Inherits Value
    Friend ReadOnly DataType As ScriptNode
    Friend ReadOnly Expression As Expression
    Friend ReadOnly Style As String

    Sub New(dataType As ScriptNode, expression As Expression, style As String)
        Me.DataType = dataType
        Me.Expression = expression
        Me.Style = style
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim estilo = If(Style.IsNullOrEmpty, "", "," & Style)
        Return $"CONVERT({DataType.Code(config)},{Expression.Code(config)}{estilo})"
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {Expression}
    End Function
End Class

''' <summary>
''' CONCAT(a, b, ...): in SQL the arguments joined by the dialect's concatenation, NULL as ''.
''' </summary>
Friend Class ConcatFunctionValue
    Inherits FunctionValue

    Sub New(name As FunctionName, arguments As FunctionArguments)
        MyBase.New(name, arguments)
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If Not config.IsSql OrElse config.Dialect <> SqlDialect.Access Then Return MyBase.Code(config)
        Return String.Join(" & ", Arguments.Select(Function(a) $"IIF(ISNULL({a.Code(config)}),'',{a.Code(config)})"))
    End Function
End Class

''' <summary>
''' DIRECTORY 'path' literal.
''' </summary>
Friend Class DirectoryLiteralValue
    Inherits Value
    Friend ReadOnly Path As Object

    Sub New(path As Object)
        Me.Path = path
    End Sub

    Public Overrides Function Value() As Object
        Dim texto = If(TypeOf Path Is StringValue, CStr(CType(Path, StringValue).Value), CStr(Path))
        ' The serializer writes special folders as "{special:temp}\x" (FullNiceName): read back the same way.
        Return texto.ToDirectoryInfo
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Dim texto = If(TypeOf Path Is ScriptNode, CType(Path, ScriptNode).Code(config).SQL, CStr(Path))
        Return "DIRECTORY " & texto
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function
End Class

''' <summary>
''' DEFAULT value FOR column of a CREATE TABLE.
''' </summary>
Friend Class DefaultColumnConstraint
    Inherits Constraint
    Friend ReadOnly DefaultValue As Object
    Friend ReadOnly Columns As Object

    Sub New(defaultValue As Object, columns As Object)
        Me.DefaultValue = defaultValue
        Me.Columns = columns
    End Sub

    ''' <summary>DEFAULT value FOR column (the table constraint rules take it as a Constraint).</summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Return $"{CType(DefaultValue, ScriptNode).Code(config)} FOR {CType(Columns, ScriptNode).Code(config)}"
    End Function
End Class

''' <summary>
''' ASSERT condition [ELSE message]: fails the script when the condition doesn't hold.
''' </summary>
Friend Class AssertStm
    Inherits SqlStm
    Friend ReadOnly Condition As Object
    Friend ReadOnly ElseMessage As Object
    Friend ReadOnly Part1 As Object
    Friend ReadOnly Part2 As Object

    Sub New(condition As Object, elseMessage As Object, part1 As Object, part2 As Object)
        MyBase.New(InstructionType.Check)
        Me.Condition = condition
        Me.ElseMessage = elseMessage
        Me.Part1 = part1
        Me.Part2 = part2
    End Sub
End Class

Friend Class AssertConditionSnowflake
    Inherits ScriptNode
End Class

Friend Class AssertConditionExists
    Inherits ScriptNode
    Friend ReadOnly Exists As Boolean

    Sub New(exists As Boolean)
        Me.Exists = exists
    End Sub
End Class

Friend Class AssertConditionPredicate
    Inherits ScriptNode
    Friend ReadOnly Part1 As Object
    Friend ReadOnly Part2 As Object

    Sub New(part1 As Object, part2 As Object)
        Me.Part1 = part1
        Me.Part2 = part2
    End Sub
End Class

''' <summary>
''' ADD type [YES|NO]: the load adds the items of that kind.
''' </summary>
Friend Class AddItemStrategy
    Inherits StrategyPropery
    Friend ReadOnly ItemType As AddStrategyType
    Friend ReadOnly AddDefault As Boolean

    Sub New(itemType As AddStrategyType, addDefault As Boolean)
        Me.ItemType = itemType
        Me.AddDefault = addDefault
    End Sub
End Class

''' <summary>
''' TABLE (columns): the audit columns a strategy adds.
''' </summary>
Friend Class AuditoryColumnStrategy
    Inherits StrategyPropery
    Friend ReadOnly Columns As CreateColumnList

    Sub New(columns As CreateColumnList)
        Me.Columns = columns
    End Sub
End Class

''' <summary>
''' Base of the customizations of a SELECT FILE (crono$... name (assignments)).
''' </summary>
Friend MustInherit Class SelectCustomization
    Inherits ScriptNode
    Friend ReadOnly Name As CustomizationNames
    Friend ReadOnly Assignments As AssignmentList

    Sub New(name As CustomizationNames, assignments As AssignmentList)
        Me.Name = name
        Me.Assignments = assignments
    End Sub
End Class

Friend Class SelectFileSqlContentCustomization
    Inherits SelectCustomization
    Sub New(name As CustomizationNames, assignments As AssignmentList)
        MyBase.New(name, assignments)
    End Sub
End Class

Friend Class SelectAssertionsCustomization
    Inherits SelectCustomization
    Sub New(name As CustomizationNames, assignments As AssignmentList)
        MyBase.New(name, assignments)
    End Sub
End Class

Friend Class CustomFileSystem
    Inherits SelectCustomization
    Sub New(name As CustomizationNames, assignments As AssignmentList)
        MyBase.New(name, assignments)
    End Sub
End Class

''' <summary>
''' Parse settings: the dialect to transpile to, whether cross joins are allowed, the variables
''' and the predicates given for sources.
''' </summary>
Public Class ParseOptions
    Implements IParseOptions

    Public Property SqlDialect As SqlDialect = SqlDialect.SQLServer Implements IParseOptions.SqlDialect
    Public Property AllowCrossJoins As Boolean = True Implements IParseOptions.AllowCrossJoins
    Public Property Variables As IEnumerable(Of ISqlVariable) Implements IParseOptions.Variables
    Public Property DeepPredicates As StringDictionary(Of List(Of IExpression)) Implements IParseOptions.DeepPredicates
End Class

''' <summary>
''' A list of load strategies, as the value of an assignment.
''' </summary>
Friend Class StrategyList
    Inherits ScriptNodeList(Of Strategy)

    Sub New(item As Strategy)
        MyBase.New(item)
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return String.Join("," & vbCrLf, Items.Select(Function(s) s.Code(config).SQL))
    End Function
End Class

''' <summary>
''' BEGIN location statements END of a logger: what the logger runs at that point of a load.
''' </summary>
Friend Class LoggerClause
    Inherits ScriptNode
    Friend ReadOnly Location As LoggerLocation
    Friend ReadOnly Statements As StatementList

    Sub New(location As LoggerLocation, statements As StatementList)
        Me.Location = location
        Me.Statements = statements
    End Sub

    ''' <summary>BEGIN PROCEDURE INITIALIZATION ... END, as the clause is read.</summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Dim lugar = Text.RegularExpressions.Regex.Replace(Location.ToString, "(?<=[a-z])(?=[A-Z])", " ").ToUpperInvariant
        Return $"BEGIN {lugar}{vbCrLf}{Statements.Code(config).SQL.TrimCrLf.Tabulado}{vbCrLf}END"
    End Function
End Class

Friend Class LoggerClauseList
    Inherits ScriptNodeList(Of LoggerClause)

    Sub New(item As LoggerClause)
        MyBase.New(item)
    End Sub
End Class

''' <summary>
''' [DEFAULT] LOGGER.name (parameters) BEGIN ... END
''' </summary>
Friend Class DbLogger
    Inherits ScriptNode
    Friend ReadOnly Name As Object
    Friend ReadOnly Parameters As Object
    Friend ReadOnly Clauses As LoggerClauseList
    Friend ReadOnly IsDefault As Object

    Sub New(name As Object, parameters As Object, clauses As LoggerClauseList, isDefault As Object)
        Me.Name = name
        Me.Parameters = parameters
        Me.Clauses = clauses
        Me.IsDefault = isDefault
    End Sub

    ''' <summary>[DEFAULT] LOGGER name [(parameters)] and its clauses, as the logger is read.</summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Dim sb As New Text.StringBuilder
        If CBool(IsDefault) Then sb.Append("DEFAULT ")
        sb.Append($"LOGGER {CType(Name, ScriptNode).Code(config)}")
        If Parameters IsNot Nothing Then sb.Append($" ({CType(Parameters, ScriptNode).Code(config)})")
        For Each clausula In Clauses.Items
            sb.AppendLine().Append(clausula.Code(config).SQL)
        Next
        Return sb.ToString
    End Function
End Class

''' <summary>
''' DECLARE logger;
''' </summary>
Friend Class DeclareLogger
    Inherits SqlStm
    Friend ReadOnly Logger As DbLogger

    Sub New(logger As DbLogger)
        MyBase.New(InstructionType.DeclareLogger)
        Me.Logger = logger
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        If config.IsSql Then Return Nothing
        Return "DECLARE " & Logger.Code(config) & ";"
    End Function
End Class

''' <summary>
''' name [= value] option of a BULK INSERT.
''' </summary>
Friend Class BulkParameter
    Inherits ScriptNode
    Friend ReadOnly Name As Object
    Friend ReadOnly Value As Object

    Sub New(name As Object, value As Object)
        Me.Name = name
        Me.Value = value
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim n = If(TypeOf Name Is ScriptNode, CType(Name, ScriptNode).Code(config).SQL, CStr(Name))
        If Value Is Nothing Then Return n
        Dim v = If(TypeOf Value Is ScriptNode, CType(Value, ScriptNode).Code(config).SQL, CStr(Value))
        Return $"{n}={v}"
    End Function
End Class

Friend Class BulkParameterList
    Inherits ScriptNodeList(Of BulkParameter)

    Sub New(item As BulkParameter)
        MyBase.New(item)
    End Sub
End Class

''' <summary>
''' [TRUNCATE AND | DELETE AND] BULK INSERT table FROM file WITH (parameters)
''' </summary>
Friend Class BulkInsertStm
    Inherits DMLStm
    Friend ReadOnly Tipo As TipoBulkInsert
    Friend ReadOnly Table As Object
    Friend ReadOnly Source As Object
    Friend ReadOnly Parameters As Object

    Sub New(tipo As TipoBulkInsert, table As Object, source As Object, parameters As Object)
        MyBase.New(InstructionType.BulkInsert, TryCast(table, Identifier))
        Me.Tipo = tipo
        Me.Table = table
        Me.Source = source
        Me.Parameters = parameters
    End Sub
End Class

''' <summary>
''' CREATE [OR REPLACE] [UNIQUE] [CLUSTERED] INDEX name ON table (columns) [WHERE ...] [INCLUDE (...)]
''' </summary>
Friend Class CreateIndexStm
    Inherits SqlStm
    Friend ReadOnly Name As IndexName
    Friend ReadOnly Table As TableName
    Friend ReadOnly Columns As ConstraintColumnList
    Friend ReadOnly Include As IncludeIndexColumns
    Friend ReadOnly Where As PredicateList
    Private ReadOnly IsUnique, OrReplace, IfNotExists As Boolean
    Private ReadOnly Clustered As ClusteredType

    ' The hook hands the symbols of CREATE [OR REPLACE] [UNIQUE] [CLUSTERED] INDEX [IF NOT EXISTS] [name] ON table (columns)
    ' [INCLUDE (...)] [WHERE ...] in this order: name, unique, clustered, table, columns, include, or replace, if not exists, where.
    Sub New(name As Object, unique As Object, clustered As Object, table As Object, columns As Object, include As Object, orReplace As Object, ifNotExists As Object, where As Object)
        MyBase.New(InstructionType.CreateIndex, TryCast(table, Identifier))
        Me.Name = name
        Me.IsUnique = CBool(unique)
        Me.Clustered = CType(clustered, ClusteredType)
        Me.Table = table
        Me.Columns = columns
        Me.Include = include
        Me.OrReplace = CBool(orReplace)
        Me.IfNotExists = CBool(ifNotExists)
        Me.Where = where
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim partes As New List(Of String) From {"CREATE"}
        If OrReplace AndAlso Not config.IsSql Then partes.Add("OR REPLACE")
        If IsUnique Then partes.Add("UNIQUE")
        If Clustered <> ClusteredType.None Then partes.Add(Clustered.DescriptionAttribute)
        partes.Add("INDEX")
        If IfNotExists AndAlso Not config.IsSql Then partes.Add("IF NOT EXISTS")
        If Name IsNot Nothing Then
            partes.Add(Name.Code(config))
        ElseIf config.IsSql Then
            ' SQL Server needs a name: the one the table gives an index of these columns.
            partes.Add(Table.GetDefaultIndexName(Columns.Items.Select(Function(c) c.ColumnName?.OnlyColumnName).ToList, Where).EncorchetaSiToca(config))
        End If
        partes.Add($"ON {Table.Code(config)} ({Columns.Code(config)})")
        If Include IsNot Nothing Then partes.Add(Include.Code(config))
        If Where IsNot Nothing Then partes.Add("WHERE " & Where.Code(config).SQL)
        Return String.Join(" ", partes)
    End Function
End Class

''' <summary>
''' A column of a table of the catalog; "*" stands for the table itself.
''' </summary>
Public Class TableColumn
    Implements ITableColumn

    Public Property Table As ITable Implements ITableColumn.Table
    Public Property Name As String Implements ITableColumn.Name
    Public Property Guid As String Implements ITableColumn.Guid
    Public Property Expression As IExpression Implements ITableColumn.Expression

    Public Shared Function Create(table As ITable) As TableColumn
        Return New TableColumn With {.Table = table, .Name = "*"}
    End Function

    Public Shared Function Create(table As ITable, name As String) As TableColumn
        Return New TableColumn With {.Table = table, .Name = name}
    End Function

    ''' <summary>
    ''' From alias.column (a column alone has no table).
    ''' </summary>
    Public Shared Function Create(fullName As String) As TableColumn
        Dim partes = fullName.DividePorPuntosConsiderandoCorchetes.ToList
        If partes.Count = 1 Then Return New TableColumn With {.Name = partes.Single}
        Dim tabla As New Table With {.TableAlias = String.Join(".", partes.Take(partes.Count - 1))}
        Return New TableColumn With {.Table = tabla, .Name = partes.Last}
    End Function
End Class

''' <summary>
''' The value of an expression literal rule (the grammar's empty alternative gives none).
''' </summary>
Friend MustInherit Class BinarySum
    Inherits Value
End Class
