' Syntax-tree nodes that RenreVoParser builds and that the statement classes use, written from
' their callers (the parser's rules give their parts, the statements what they read).

''' <summary>
''' Base of the clauses of a generated statement: a list of already written items.
''' </summary>
Friend MustInherit Class Clausula
    ''' <summary>
    ''' The items of the clause, already written as text. A subclass adds to this list or reads from
    ''' it, and each instance gets its own list.
    ''' </summary>
    Protected lista As New List(Of String)

    Sub New()
    End Sub

    ''' <summary>
    ''' A Nothing sequence gives an empty clause and does not fail. Any other sequence is enumerated
    ''' once, here, into the clause's own list.
    ''' </summary>
    Sub New(items As IEnumerable(Of String))
        If items IsNot Nothing Then lista.AddRange(items)
    End Sub
End Class

''' <summary>
''' Base of the statements that run an action of the engine (workflow, run, export, chart):
''' they have no SQL of their own and are written back as RenreVo.
''' </summary>
Public MustInherit Class ActionStatement
    Inherits ScriptNode
    Implements IStatement

    ''' <summary>
    ''' Fixed when the statement is built. The Type property reports it unchanged.
    ''' </summary>
    Private ReadOnly InstructionType As InstructionType

    Friend Sub New(type As InstructionType)
        Me.InstructionType = type
    End Sub

    ''' <summary>
    ''' The only code an action statement has. Code and Codes both route through it, so a subclass
    ''' writes its text in one place.
    ''' </summary>
    Friend MustOverride Function RenreVoCode(config As Config) As SqlString

    Friend Overrides Function Code(config As Config) As SqlString
        Return RenreVoCode(config)
    End Function

    ''' <summary>
    ''' When SQL is requested, the statement yields no code at all (an empty sequence, not an empty
    ''' string). For any other output it yields its RenreVo text as one item.
    ''' </summary>
    Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
        If config.IsSql Then Return {}
        Return {RenreVoCode(config)}
    End Function

    Public ReadOnly Property [Type] As InstructionType Implements IStatement.Type
        Get
            Return InstructionType
        End Get
    End Property

    ''' <summary>
    ''' The location, and the text position below, both come from the node's own Location.
    ''' </summary>
    Private ReadOnly Property IStatement_Location As Location Implements IStatement.Location
        Get
            Return Location
        End Get
    End Property

    Private ReadOnly Property IStatement_StatmentTextPosition As TextPosition Implements IStatement.StatmentTextPosition
        Get
            Return Location
        End Get
    End Property

    ''' <summary>
    ''' Only the statements directly inside this one, as SubStatements gives them.
    ''' </summary>
    Private Function IStatement_SubInstrucciones() As IEnumerable(Of IStatement) Implements IStatement.SubInstrucciones
        Return SubStatements()
    End Function

    ''' <summary>
    ''' Nothing by default. A subclass that names a table or another object overrides it.
    ''' </summary>
    Public Overridable ReadOnly Property MainIdentifier As IIdentifier Implements IStatement.MainIdentifier
        Get
            Return Nothing
        End Get
    End Property

    Public Function Identifiers() As IEnumerable(Of IIdentifier) Implements IStatement.Identifiers
        Return IIdentifiers()
    End Function

    ''' <summary>
    ''' Each generated SqlString is turned into its SQL text and collected into a list, so callers
    ''' get finished strings rather than a lazy sequence.
    ''' </summary>
    Public Function Transpile(Optional sharedContext As ISharedContext = Nothing) As IEnumerable(Of String) Implements IStatement.Transpile
        Return SQLs(sharedContext).Select(Function(s) s.SQL).ToList
    End Function

    Public ReadOnly Property RenreVo As String Implements IStatement.RenreVo
        Get
            Return CodeRenreVo()
        End Get
    End Property

    Public ReadOnly Property Parent As IStatement Implements IStatement.Parent
        Get
            ' Climbs the parent chain past nodes that are not statements, such as lists and
            ' clauses, up to the nearest IStatement. For a statement held in a list under a
            ' procedure, the list is skipped and the procedure statement is returned. At the root
            ' the loop ends with Nothing.
            Dim p = Padre
            While p IsNot Nothing AndAlso Not TypeOf p Is IStatement
                p = p.Padre
            End While
            Return TryCast(p, IStatement)
        End Get
    End Property

    Public ReadOnly Property StatementType As String Implements IStatement.StatementType
        Get
            ' The text comes from the Description attribute of the instruction type given to the
            ' constructor.
            Return Type.DescriptionAttribute
        End Get
    End Property

    Public Overridable ReadOnly Property StatementSubtype As String Implements IStatement.StatementSubtype
        Get
            ' By default a statement has no finer subtype than its type.
            Return StatementType
        End Get
    End Property

    Public Overridable ReadOnly Property Items As IEnumerable(Of IStatement) Implements IStatement.Items
        Get
            ' An action statement has no child statements unless a subclass overrides this.
            Return {}
        End Get
    End Property
End Class

''' <summary>
''' Name = value list of a generic object or an option clause.
''' </summary>
Friend Class AssignmentList
    Inherits ScriptNodeList(Of Assignment)

    Sub New()
    End Sub

    Sub New(item As Assignment)
        MyBase.New(item)
    End Sub

    ''' <summary>
    ''' The value assigned to the name, or Nothing.
    ''' </summary>
    Function GetValue(name As String) As ScriptNode
        ' Names are matched ignoring case, and when a name is assigned twice the first assignment
        ' wins. The null-conditional gives Nothing both for an unassigned name and for an
        ' assignment without a value.
        Return Items.FirstOrDefault(Function(a) String.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase))?.Value
    End Function

    ''' <summary>
    ''' The value assigned to the name, as T (its default when the name is not assigned).
    ''' </summary>
    Function Item(Of T)(name As String, config As Config, Optional [default] As T = Nothing) As T
        ' The lookup uses the same rule as GetValue: case-insensitive, first match wins.
        Dim asignacion = Items.FirstOrDefault(Function(a) String.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase))
        ' The fallbacks come in a fixed order. A missing name gives the default, then a Nothing
        ' value gives it too. For Item(Of Integer)("Timeout", config, 30) with no Timeout
        ' assignment, the result is 30.
        If asignacion Is Nothing Then Return [default]
        Dim valor = asignacion.NodeValue(config)
        If valor Is Nothing Then Return [default]
        ' A value that is already a T is returned as it is. Only other values go through the
        ' conversion below.
        If TypeOf valor Is T Then Return CType(valor, T)
        ' The conversion is done by CreateFrom, which gets the config's base directory. When
        ' config is Nothing, the null-conditional passes Nothing instead.
        Return CType(GetType(T).CreateFrom(valor, config?.BaseDirectory), T)
    End Function

    ''' <summary>
    ''' The value assigned to the name, as T, evaluated without a script context (Nothing when not assigned).
    ''' </summary>
    Function Evaluate(Of T)(name As String) As T
        ' A fresh Config is used, so nothing from the caller's script settings takes part in the
        ' evaluation.
        Return Item(Of T)(name, New Config)
    End Function

    ''' <summary>
    ''' Sets every assigned property on the instance.
    ''' </summary>
    Friend Sub [Set](tipo As Type, instancia As Object, config As Config)
        ' Assignments are applied one by one in list order, each on the same instance.
        For Each a In Items
            a.Set(tipo, instancia, config)
        Next
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        ' One assignment per line, with the separating comma at the end of each line.
        Return String.Join("," & vbCrLf, Items.Select(Function(a) a.Code(config).SQL))
    End Function
End Class

Friend Class ColumnNameList
    Inherits ScriptNodeList(Of ColumnName)

    Sub New(item As ColumnName)
        MyBase.New(item)
    End Sub

    ''' <summary>
    ''' The full names of the columns.
    ''' </summary>
    Public ReadOnly Property ColumNames As IEnumerable(Of String)
        Get
            ' The names are collected into a list, one per column, in list order.
            Return Items.Select(Function(c) c.FullName).ToList
        End Get
    End Property
End Class

Friend Class Collation
    Inherits ScriptNode
    ''' <summary>
    ''' The collation name. Code writes it after the COLLATE keyword.
    ''' </summary>
    Friend ReadOnly Name As CollationName

    Sub New(name As CollationName)
        Me.Name = name
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return "COLLATE " & Name.Code(config)
    End Function
End Class

''' <summary>
''' A named constraint or index of a CREATE TABLE, or one written from its finished text.
''' </summary>
Public Class TableConstraint
    Inherits ScriptNode
    Implements ICreateColumn
    ''' <summary>
    ''' The parsed form uses these three fields: type, name node and constraint.
    ''' </summary>
    Friend ReadOnly ConstraintType As ConstraintType
    Friend ReadOnly Name As ConstraintName
    Friend ReadOnly Constraint As Constraint
    ''' <summary>
    ''' The finished-text form uses Text and TextName. A non-Nothing Text marks this form, and Code
    ''' and the checks below look at it first.
    ''' </summary>
    Private ReadOnly Text As String
    Private ReadOnly TextName As String

    Friend Sub New(type As ConstraintType, name As ConstraintName, constraint As Constraint)
        Me.ConstraintType = type
        Me.Name = name
        Me.Constraint = constraint
    End Sub

    Sub New(name As String, text As String)
        Me.TextName = name
        Me.Text = text
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        ' Text wins over the parsed parts. Unnamed text is returned unchanged. Named text becomes
        ' CONSTRAINT, then the name (bracketed as the config decides), then the text.
        If Text IsNot Nothing Then
            If TextName.IsNullOrEmpty Then Return Text
            Return $"CONSTRAINT {TextName.EncorchetaSiToca(config)} {Text}"
        End If
        ' In the parsed form, a constraint without a name writes only its own code. With a name it
        ' is written as the type's description, the name and the constraint.
        If Name Is Nothing Then Return Constraint.Code(config)
        Return $"{ConstraintType.DescriptionAttribute} {Name.Code(config)} {Constraint.Code(config)}"
    End Function

    Private Function ICreateColumn_Name() As String Implements ICreateColumn.Name
        ' The name of the text form comes first, then the parsed name node. The result is Nothing
        ' when there is neither.
        Return If(TextName, Name?.Name)
    End Function

    Friend Function CodeEnCreateTable(config As Config) As String Implements ICreateColumn.CodeEnCreateTable
        Return Code(config)
    End Function

    Friend ReadOnly Property IsConstraintPrimaryKey As Boolean
        Get
            ' The text form is classified by its leading words, ignoring leading blanks and case.
            ' For example, "  primary key (Id)" counts as a primary key.
            If Text IsNot Nothing Then Return Text.TrimStart.StartsWith("PRIMARY KEY", StringComparison.OrdinalIgnoreCase)
            Return Constraint IsNot Nothing AndAlso Constraint.IsPrimaryKey
        End Get
    End Property

    ''' <summary>
    ''' A foreign key is added to the table by its own ALTER TABLE after the tables exist.
    ''' </summary>
    Friend ReadOnly Property IsAddForeignKeyConstraint As Boolean Implements ICreateColumn.IsAddForeignKeyConstraint
        Get
            ' The text form is tested the same way as the primary-key check: leading blanks
            ' skipped, case ignored.
            If Text IsNot Nothing Then Return Text.TrimStart.StartsWith("FOREIGN KEY", StringComparison.OrdinalIgnoreCase)
            Return Constraint IsNot Nothing AndAlso Constraint.IsForeignKey
        End Get
    End Property

    ''' <summary>
    ''' Whether a key constraint of the table lists the column.
    ''' </summary>
    Friend Function ContainsColumnName(column As ColumnName) As Boolean
        Dim u = TryCast(Constraint, UniqueConstraint)
        ' Only a UniqueConstraint that lists columns can contain one. A text-form constraint,
        ' another kind of constraint, or a Nothing column gives False.
        If u?.Columns Is Nothing OrElse column Is Nothing Then Return False
        ' Each listed column is compared through OnlyColumnName and EsEquivalente. Entries that
        ' are not column names are skipped.
        Return u.Columns.Items.Any(Function(c) c.ColumnName IsNot Nothing AndAlso c.ColumnName.OnlyColumnName.EsEquivalente(column.OnlyColumnName))
    End Function

    Friend Function AlterTableAdd(table As TableName, config As Config) As String
        ' The constraint is written as its own Code, so a named constraint keeps its CONSTRAINT
        ' prefix inside the ADD.
        Return $"ALTER TABLE {table.Code(config)} ADD {Code(config)}"
    End Function

    ''' <summary>
    ''' The ALTER TABLE ADD, guarded so that it only runs when the constraint is not there yet.
    ''' </summary>
    Friend Function AlterTableAddIfNotExists(table As TableName, config As Config) As String
        ' The guard needs a name. Without one, the plain ADD is returned and runs unconditionally.
        Dim nombre = If(TextName, Name?.Name)
        If nombre.IsNullOrEmpty Then Return AlterTableAdd(table, config)
        ' Quotes are doubled inside the SQL literal, so a name O'K becomes 'O''K'. The ADD
        ' statement is indented under the IF.
        Return $"IF OBJECT_ID('{nombre.Replace("'", "''")}') IS NULL{vbCrLf}{AlterTableAdd(table, config).Tabulado}"
    End Function
End Class

''' <summary>
''' [CONSTRAINT name] PRIMARY KEY | UNIQUE | (index) [CLUSTERED | NONCLUSTERED] [(columns)]
''' </summary>
Friend Class UniqueConstraint
    Inherits ColumnConstraint
    Friend ReadOnly ConstraintNameNode As ConstraintName
    Friend ReadOnly UniqueType As UniqueType
    Friend ReadOnly ClusteredType As ClusteredType
    Friend ReadOnly Columns As ConstraintColumnList

    ''' <summary>
    ''' The parts come from the rule in any order; each is told by its type.
    ''' </summary>
    Sub New(ParamArray parts As Object())
        ' Each part is recognised by its type, so the rule's order doesn't matter. A later part of
        ' the same type overwrites an earlier one, and parts of other types are ignored. Parts
        ' that are absent keep their defaults: Nothing for the nodes, the zero value for the
        ' enums.
        For Each p In parts
            If TypeOf p Is ConstraintName Then ConstraintNameNode = CType(p, ConstraintName)
            If TypeOf p Is UniqueType Then UniqueType = CType(p, UniqueType)
            If TypeOf p Is ClusteredType Then ClusteredType = CType(p, ClusteredType)
            If TypeOf p Is ConstraintColumnList Then Columns = CType(p, ConstraintColumnList)
        Next
    End Sub

    ''' <summary>
    ''' True only for the Unique kind. A primary key is reported by IsPrimaryKey, not here.
    ''' </summary>
    Public ReadOnly Property IsUnique As Boolean
        Get
            Return UniqueType = UniqueType.Unique
        End Get
    End Property

    Public ReadOnly Property IsNonUnique As Boolean
        Get
            Return UniqueType = UniqueType.NonUnique
        End Get
    End Property

    Public Overrides Function IsPrimaryKey() As Boolean
        Return UniqueType = UniqueType.PrimaryKey
    End Function

    Public Function IsClustered() As Boolean?
        ' Three states. None gives Nothing (no clustering was written), Clustered gives True, and
        ' any other value gives False.
        If ClusteredType = ClusteredType.None Then Return Nothing
        Return ClusteredType = ClusteredType.Clustered
    End Function

    Public Overrides Function ConstraintName() As String
        ' Nothing when the constraint was written without a name.
        Return ConstraintNameNode?.Name
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Dim partes As New List(Of String)
        ' The parts are collected in SQL order: the optional CONSTRAINT name, the kind, the
        ' clustering, then the columns.
        If ConstraintNameNode IsNot Nothing Then partes.Add($"CONSTRAINT {ConstraintNameNode.Code(config)}")
        partes.Add(UniqueType.DescriptionAttribute)
        partes.Add(ClusteredType.DescriptionAttribute)
        ' The column list is written only when it has entries, so no empty parentheses appear.
        If Columns IsNot Nothing AndAlso Columns.Count > 0 Then partes.Add($"({Columns.Code(config)})")
        ' Parts whose description is empty are dropped before joining, so an unstated clustering
        ' leaves no double space.
        Return String.Join(" ", partes.Where(Function(p) Not String.IsNullOrEmpty(p)))
    End Function

    ''' <summary>
    ''' CREATE [UNIQUE] [CLUSTERED] INDEX of the constrained column.
    ''' </summary>
    Friend Function CreateIndexCode(table As TableName, config As Config) As String
        ' An explicit table wins. ConstrainedTable is used only when the caller passes Nothing.
        Dim tabla = If(table, ConstrainedTable)
        Dim columna = ConstrainedColumn
        ' A primary key also gets a UNIQUE index. Any other kind gets a plain index.
        Dim unico = If(IsUnique OrElse IsPrimaryKey(), "UNIQUE ", "")
        ' The index name comes from DefaultIndexName and the constrained column.
        ' AllDefinitionsIfNotExistsSql checks sys.indexes for the name built by the same call, so
        ' the guard and the index it guards agree.
        Dim nombre = tabla.DefaultIndexName(columna.OnlyColumnName)
        ' RemoveDoubleSpaces collapses the gap left when the clustering description is empty.
        Return $"CREATE {unico}{ClusteredType.DescriptionAttribute} INDEX {nombre.EncorchetaSiToca} ON {tabla.Code(config)}({columna.OnlyColumnName.EncorchetaSiToca})".RemoveDoubleSpaces(" ")
    End Function
End Class

Friend Class Login
    Inherits SimpleName
    Sub New(name As String)
        MyBase.New(name)
    End Sub
End Class

Friend Class Role
    Inherits SimpleName
    Sub New(name As String)
        MyBase.New(name)
    End Sub
End Class

''' <summary>
''' DECLARE of variables.
''' </summary>
Friend Class DeclareVariable
    Inherits SqlStm
    Friend ReadOnly Variables As VariableDeclarationList

    Sub New(variables As VariableDeclarationList)
        MyBase.New(InstructionType.DeclareVariable)
        Me.Variables = variables
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        ' A single DECLARE keyword is followed by the whole variable list as the list writes it.
        Return "DECLARE " & Variables.Code(config)
    End Function
End Class

''' <summary>
''' The DECLAREs that go with an ETL statement.
''' </summary>
Friend Class DeclareList
    Inherits ScriptNodeList(Of DeclareVariable)

    Sub New(item As DeclareVariable)
        MyBase.New(item)
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        ' One DECLARE statement per line, in list order.
        Return String.Join(vbCrLf, Items.Select(Function(d) d.Code(config).SQL))
    End Function
End Class

Friend Class ForEachClause
    Inherits ScriptNode
    Friend ReadOnly Expressions As ExpressionList

    Sub New(expressions As ExpressionList)
        Me.Expressions = expressions
    End Sub

    Friend ReadOnly Property Expresiones As IEnumerable(Of Expression)
        Get
            ' The items of the expression list, as the clause received them.
            Return Expressions.Items
        End Get
    End Property

    Public Function Campos() As IEnumerable(Of ITableColumn)
        ' The fields read by every expression of the clause, with repeats kept.
        Return Expresiones.SelectMany(Function(e) e.Campos).ToList
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' The expressions follow FOR EACH as the list writes them.
        Return "FOR EACH " & Expressions.Code(config)
    End Function
End Class

''' <summary>
''' An argument of a function: an expression, or the * of COUNT(*).
''' </summary>
Friend Class ArgumentItem
    Inherits ScriptNode
    ''' <summary>
    ''' Exactly one form is set. An expression argument has IsAsterisk False, and the asterisk has
    ''' Expression Nothing.
    ''' </summary>
    Friend ReadOnly Expression As Expression
    Friend ReadOnly IsAsterisk As Boolean

    Sub New(expression As Expression)
        Me.Expression = expression
    End Sub

    Sub New(isAsterisk As Boolean)
        Me.IsAsterisk = isAsterisk
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        ' The asterisk is checked first, because that form has no expression to write.
        If IsAsterisk Then Return "*"
        Return Expression.Code(config)
    End Function
End Class

Friend Class ArgumentList
    Inherits ScriptNodeList(Of ArgumentItem)

    Sub New()
    End Sub

    Sub New(item As ArgumentItem)
        MyBase.New(item)
    End Sub

    Function Expressions() As IEnumerable(Of Expression)
        ' Asterisk items are skipped, so COUNT(*) yields no expressions while COUNT(x) yields x.
        Return Items.Where(Function(i) i.Expression IsNot Nothing).Select(Function(i) i.Expression).ToList
    End Function
End Class

Friend Class StrategyPropery
    Inherits ScriptNode
End Class

Friend Class StrategyProperties
    Inherits ScriptNodeList(Of StrategyPropery)

    Sub New()
    End Sub

    Sub New(item As StrategyPropery)
        MyBase.New(item)
    End Sub
End Class

''' <summary>
''' A named load strategy: its properties, ETL type and options.
''' </summary>
Friend Class Strategy
    Inherits ScriptNode
    ''' <summary>
    ''' The declared name under which the strategy is found, together with its properties, ETL type
    ''' and options.
    ''' </summary>
    Friend ReadOnly Name As StrategyName
    Friend ReadOnly Properties As StrategyProperties
    Friend ReadOnly EtlType As EtlType
    Friend ReadOnly Options As EtlOptionsClause

    Sub New(name As StrategyName, properties As StrategyProperties, etlType As EtlType, options As EtlOptionsClause)
        Me.Name = name
        Me.Properties = properties
        Me.EtlType = etlType
        Me.Options = options
    End Sub
End Class

Friend Interface StrategyCondition
End Interface

''' <summary>
''' The referenced columns of a foreign key; Columns is Nothing when none are written.
''' </summary>
Friend Class RefColumns
    Inherits ScriptNode
    Friend ReadOnly Columns As ColumnNameList

    Sub New(columns As ColumnNameList)
        Me.Columns = columns
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        ' Without referenced columns nothing is written, rather than empty parentheses.
        If Columns Is Nothing Then Return String.Empty
        Return $"({Columns.Code(config)})"
    End Function

    ''' <summary>
    ''' The referenced column names, unbracketed.
    ''' </summary>
    Public ReadOnly Property Names As IEnumerable(Of String)
        Get
            ' Gives an empty sequence instead of failing when no columns are written.
            If Columns Is Nothing Then Return {}
            Return Columns.Items.Select(Function(c) c.OnlyColumnName).ToList
        End Get
    End Property

    ''' <summary>
    ''' The referenced column names joined by commas ("" when none are written).
    ''' </summary>
    Public ReadOnly Property ColumnNames As String
        Get
            ' For referenced columns A and B this gives "A,B", with no spaces.
            Return String.Join(",", Names)
        End Get
    End Property
End Class

''' <summary>
''' Header and body of a procedure.
''' </summary>
Friend Class Procedure
    Inherits ScriptNode
    Friend ReadOnly ProcedureName As ProcedureName
    Friend ReadOnly Parameters As ParameterIdentifierList
    Friend ReadOnly WithoutLogger As WithoutLogger
    Friend ReadOnly Body As IProcedureBody
    ''' <summary>
    ''' Settable after construction. IsMain reads it, and the script writes MAIN only when it is
    ''' Main.
    ''' </summary>
    Friend Property ProcedureType As ProcedureType

    Sub New(name As ProcedureName, parameters As ParameterIdentifierList, withoutLogger As WithoutLogger, body As IProcedureBody)
        Me.ProcedureName = name
        Me.Parameters = parameters
        Me.WithoutLogger = withoutLogger
        Me.Body = body
    End Sub

    Public ReadOnly Property FullName As String
        Get
            Return ProcedureName.FullName
        End Get
    End Property
End Class

Partial Friend Class CreateProcedureStm
    Inherits SqlStm
    Implements ICreateProcedure
    Friend ReadOnly Procedure As Procedure
    Friend ReadOnly OrAlter As Boolean

    Sub New(procedure As Procedure, orAlter As Boolean)
        ' The procedure name is handed to the base together with the instruction type.
        MyBase.New(InstructionType.CreateProcedure, procedure.ProcedureName)
        Me.Procedure = procedure
        Me.OrAlter = orAlter
    End Sub

    Friend ReadOnly Property ProcedureName As ProcedureName
        Get
            Return Procedure.ProcedureName
        End Get
    End Property

    Public Function DatabaseName() As String
        Return Procedure.ProcedureName.DatabaseName()
    End Function

    ''' <summary>
    ''' CREATE [OR ALTER] PROCEDURE name [(parameters)] AS body. MAIN and WITHOUT LOGGER are RenreVo's own
    ''' and only written back there.
    ''' </summary>
    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim sb As New Text.StringBuilder("CREATE ")
        ' OR ALTER is written in every output.
        If OrAlter Then sb.Append("OR ALTER ")
        ' MAIN exists only in RenreVo, so SQL output never contains it.
        If config.IsRenreVo AndAlso IsMain Then sb.Append("MAIN ")
        sb.Append("PROCEDURE ").Append(ProcedureName.Code(config).SQL)
        ' Parameters are written between parentheses only when there is at least one. For
        ' parameters p1 and p2 this gives "(p1, p2)" after the name.
        If Procedure.Parameters IsNot Nothing AndAlso Procedure.Parameters.Items.Count > 0 Then
            sb.Append("(").Append(String.Join(", ", Procedure.Parameters.Items.Select(Function(p) p.Code(config).SQL))).Append(")")
        End If
        ' WITHOUT LOGGER is also RenreVo-only and is dropped from SQL.
        If config.IsRenreVo AndAlso Procedure.WithoutLogger IsNot Nothing Then sb.Append(" ").Append(Procedure.WithoutLogger.Code(config).SQL)
        ' AS ends the header line, and the body starts on the next line.
        sb.AppendLine(" AS")
        ' The body is written only when it is a ScriptNode. Otherwise the statement ends after AS.
        Dim body = TryCast(Procedure.Body, ScriptNode)
        If body IsNot Nothing Then sb.Append(body.Code(config).SQL)
        Return sb.ToString
    End Function

#Region "ICreateProcedure"

    Public ReadOnly Property Name As IIdentifier Implements ICreateProcedure.Name
        Get
            Return ProcedureName
        End Get
    End Property

    Public ReadOnly Property IsMain As Boolean Implements ICreateProcedure.IsMain
        Get
            Return Procedure.ProcedureType = ProcedureType.Main
        End Get
    End Property

    ''' <summary>
    ''' The loads (ETL statements) of the body, in script order.
    ''' </summary>
    Public ReadOnly Property Loads As IEnumerable(Of IEtlStatement) Implements ICreateProcedure.Loads
        Get
            ' Every ETL statement nested anywhere under the procedure, collected into a list.
            Return DescendientesTipo(Of IEtlStatement)().ToList
        End Get
    End Property

    ''' <summary>
    ''' The tables the loads of the body fill.
    ''' </summary>
    Public Function TargetTables() As IEnumerable(Of IIdentifier) Implements ICreateProcedure.TargetTables
        ' Loads without a target table are skipped rather than giving Nothing entries.
        Return Loads.Select(Function(l) l.TargetTable).Where(Function(t) t IsNot Nothing).ToList
    End Function

    Public ReadOnly Property CreateProcedureName As String Implements ICreateProcedure.CreateProcedureName
        Get
            Return Procedure.FullName
        End Get
    End Property

#End Region
End Class

''' <summary>
''' name = expression option of a statement.
''' </summary>
Friend Class ParameterOption
    Inherits ScriptNode
    Friend ReadOnly OptionName As ParameterOptionName
    Friend ReadOnly Expression As Expression

    Sub New(name As ParameterOptionName, expression As Expression)
        Me.OptionName = name
        Me.Expression = expression
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return OptionName.Name
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        ' Written as name=expression, with no spaces around the equals sign.
        Return $"{OptionName.Code(config)}={Expression.Code(config)}"
    End Function
End Class

''' <summary>
''' IDENTITY(column) of the ETL options, with its clustering.
''' </summary>
Friend Class OptionalIdentity
    Inherits ScriptNode
    Friend ReadOnly ColumnName As ColumnName
    Friend ReadOnly ClusteredType As ClusteredType

    Sub New(column As ColumnName, clusteredType As ClusteredType)
        Me.ColumnName = column
        Me.ClusteredType = clusteredType
    End Sub

    Public ReadOnly Property IsClustered As Boolean
        Get
            ' True only for Clustered. None and any other value give False.
            Return ClusteredType = ClusteredType.Clustered
        End Get
    End Property
End Class

Friend Class OnDeleteOption
    Inherits ScriptNode
    Friend ReadOnly [Option] As OnDeleteOptions

    Sub New([option] As OnDeleteOptions)
        Me.Option = [option]
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return Description
    End Function

    Public ReadOnly Property Description As String
        Get
            ' The option's Description attribute follows the fixed ON DELETE prefix.
            Return "ON DELETE " & [Option].DescriptionAttribute
        End Get
    End Property
End Class

''' <summary>
''' Base of the USING options of a join.
''' </summary>
Friend MustInherit Class UsingOption
    Inherits ScriptNode

    ''' <summary>
    ''' Each option writes the query its join reads from.
    ''' </summary>
    Public MustOverride Function SuperQuery(config As Config) As String
End Class

Friend Class ConstraintList
    Inherits ScriptNodeList(Of Constraint)

    Sub New(item As Constraint)
        MyBase.New(item)
    End Sub

    Friend ReadOnly Property DefaultConstraint As DefaultConstraint
        Get
            ' The first default in the list is used, and any later ones are ignored.
            Return Items.OfType(Of DefaultConstraint).FirstOrDefault
        End Get
    End Property

    Friend ReadOnly Property NullNotNullConstraint As INullNotNullConstraint
        Get
            ' As with the default, only the first nullability constraint counts.
            Return Items.OfType(Of INullNotNullConstraint).FirstOrDefault
        End Get
    End Property

    Friend ReadOnly Property ForeignKey As IForeignConstraint
        Get
            ' As with the default, only the first foreign key counts.
            Return Items.OfType(Of IForeignConstraint).FirstOrDefault
        End Get
    End Property

    Friend ReadOnly Property ContieneNullInfo As Boolean
        Get
            Return NullNotNullConstraint IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The constraints written inside the column definition. In SQL the primary key, the
    ''' indexes and the foreign key go to their own table constraints and statements.
    ''' </summary>
    Friend Function CodeEnCreateTable(config As Config) As String
        ' RenreVo keeps every constraint inline. SQL drops foreign keys and every UniqueConstraint
        ' (primary key, unique and index), because AllDefinitionsSql and the table constraints
        ' emit those separately.
        Dim enLinea = Items.Where(Function(c) config.IsRenreVo OrElse Not (c.IsForeignKey OrElse TypeOf c Is UniqueConstraint))
        ' Constraints whose code is empty are dropped, so the joined text has single spaces only.
        Return String.Join(" ", enLinea.Select(Function(c) c.Code(config).SQL).Where(Function(s) Not String.IsNullOrEmpty(s)))
    End Function
End Class

Friend Class ConstraintColumnList
    Inherits ScriptNodeList(Of ConstraintColumn)

    Sub New()
    End Sub

    Sub AddConstraintColumn(column As ConstraintColumn)
        ' A Nothing column is ignored, so the list never holds Nothing entries.
        If column IsNot Nothing Then Items.Add(column)
    End Sub
End Class

''' <summary>
''' A column of a key constraint with its order (ASC/DESC).
''' </summary>
Friend Class ConstraintColumn
    Inherits ScriptNode
    ''' <summary>
    ''' Column and Order are kept as plain objects. Each is either a node written through Code or a
    ''' value taken as text.
    ''' </summary>
    Friend ReadOnly Column As Object
    Friend ReadOnly Order As Object

    Sub New(column As Object, order As Object)
        Me.Column = column
        Me.Order = order
    End Sub

    ''' <summary>
    ''' Nothing when the column is not a ColumnName node.
    ''' </summary>
    Friend ReadOnly Property ColumnName As ColumnName
        Get
            Return TryCast(Column, ColumnName)
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        ' Both parts take the same path: node code when they are a ScriptNode, otherwise converted
        ' as text.
        Dim c = If(TypeOf Column Is ScriptNode, CType(Column, ScriptNode).Code(config).SQL, CStr(Column))
        Dim o = If(TypeOf Order Is ScriptNode, CType(Order, ScriptNode).Code(config).SQL, CStr(Order))
        ' Without an order only the column is written. Column Id with order DESC gives "Id DESC".
        Return If(o.IsNullOrEmpty, c, $"{c} {o}")
    End Function
End Class

''' <summary>
''' FILE reference of a DECLARE FILES.
''' </summary>
Friend Class FilesId
    Inherits ScriptNode
    Friend ReadOnly Value As Object

    Sub New(value As Object)
        Me.Value = value
    End Sub

    ''' <summary>
    ''' The files the reference names: a file, the files of a folder, or the files a pattern
    ''' (* ?) matches in its folder.
    ''' </summary>
    Friend Function FilesInfo() As IEnumerable(Of IO.FileInfo)
        ' The path is the text of a string literal, the RenreVo code of any other node, or the
        ' value itself converted to a string.
        Dim ruta = If(TypeOf Value Is StringValue, CType(Value, StringValue).Text, CStr(If(TypeOf Value Is ScriptNode, CType(Value, ScriptNode).CodeRenreVo, Value)))
        ' An existing folder gives all of its files, sorted by name.
        If IO.Directory.Exists(ruta) Then Return New IO.DirectoryInfo(ruta).GetFiles.OrderBy(Function(f) f.Name).ToList
        Dim nombre = IO.Path.GetFileName(ruta)
        If nombre.IndexOfAny({"*"c, "?"c}) >= 0 Then
            Dim carpeta = IO.Path.GetDirectoryName(ruta)
            ' A pattern without a folder is searched in the current directory.
            Return New IO.DirectoryInfo(If(String.IsNullOrEmpty(carpeta), ".", carpeta)).GetFiles(nombre).OrderBy(Function(f) f.Name).ToList
        End If
        ' Otherwise a single FileInfo for the path. FileInfo does not check that the file exists.
        Return {New IO.FileInfo(ruta)}
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' A node writes its own code. A plain value is written as its text.
        Return If(TypeOf Value Is ScriptNode, CType(Value, ScriptNode).Code(config), New SqlString(CStr(Value)))
    End Function
End Class

''' <summary>
''' Marks the objects that can be an element of a chart.
''' </summary>
Public Interface IChartElement
End Interface

''' <summary>
''' A node that stands for one value.
''' </summary>
Public Interface ISingleValueScriptNode
    Function ToValue() As br
End Interface

''' <summary>
''' A data item that is also written as JSON.
''' </summary>
Public Interface IJsonDataItem
    Inherits IDataItem, IJsonStatement
    ''' <summary>
    ''' Redeclared so that the JSON item exposes DataItemType for both reading and writing.
    ''' </summary>
    Shadows Property DataItemType As DataItemType
    ''' <summary>
    ''' The RenreVo of the item's query, then those of the items nested in its columns (ISydadexColumn.JsonData),
    ''' depth first: one table each, in the order the JSON relations are built.
    ''' </summary>
    ReadOnly Property BasicRenreVoQueries As IEnumerable(Of String)
    Function Transpile(context As TranspileContext) As IEnumerable(Of String)
End Interface

Friend Class JsonDataItem
    Inherits DataItem
    Implements IJsonDataItem

    Friend Sub New(id As IIdentifier, query As IQueryStatement)
        MyBase.New(id, query)
    End Sub

    Private Property ItemName As String Implements IJsonStatement.Name
        Get
            ' The JSON name is the full name of the item's table, or Nothing when it has no table.
            Return Table?.FullName
        End Get
        Set(value As String)
            ' Setting the name rebuilds the table identifier from the text, and Nothing clears it.
            Table = value?.ToIdentifier
        End Set
    End Property

    ''' <summary>
    ''' One property implements DataItemType for both interfaces, so the two always report the same
    ''' value from the base item.
    ''' </summary>
    Private Property JsonDataItemType As DataItemType Implements IJsonStatement.DataItemType, IJsonDataItem.DataItemType
        Get
            Return DataItemType
        End Get
        Set(value As DataItemType)
            DataItemType = value
        End Set
    End Property

    Public ReadOnly Iterator Property BasicRenreVoQueries As IEnumerable(Of String) Implements IJsonDataItem.BasicRenreVoQueries
        Get
            ' The item's own query comes first. Query is read without a guard, so it must be set.
            Yield Query.RenreVo
            ' EmptyIfNull lets an item with no columns yield only its own query.
            For Each c In Query.Columns.EmptyIfNull
                Dim nested = TryCast(c.JsonData, IJsonDataItem)
                If nested Is Nothing Then Continue For
                ' Recursing into each nested item makes the order depth first. If column A holds
                ' X, X holds Y, and column B holds Z, the order is own, X, Y, Z.
                For Each q In nested.BasicRenreVoQueries
                    Yield q
                Next
            Next
        End Get
    End Property

    Public Function Transpile(context As TranspileContext) As IEnumerable(Of String) Implements IJsonDataItem.Transpile
        ' The context is not used. The result is the RenreVo texts, not SQL, collected into a
        ' list.
        Return BasicRenreVoQueries.ToList
    End Function

    Friend Function RenreVoCodeforExcelStm(config As Config) As String
        ' The Excel statement uses the item's ordinary code with the given config.
        Return Code(config)
    End Function
End Class

Friend Class JsonDataSet
    Inherits ScriptNodeList(Of JsonDataItem)

    Sub New(item As JsonDataItem)
        MyBase.New(item)
    End Sub
End Class

''' <summary>
''' Predicates given to the transpiler for the sources they apply to.
''' </summary>
Friend Class DeepPredicateList
    ''' <summary>
    ''' Filled by the caller. Each expression is a predicate for the sources it applies to.
    ''' </summary>
    Friend ReadOnly PredicateItems As New List(Of Expression)
End Class

''' <summary>
''' Options of a parse that reach the nodes as they are built.
''' </summary>
Public Class InitializationOptions
End Class

''' <summary>
''' WHEN condition THEN result of a CASE.
''' </summary>
Friend Class CaseItem
    Inherits ScriptNode
    Friend ReadOnly Condition As Expression
    Friend ReadOnly Result As Expression

    Sub New(condition As Expression, result As Expression)
        Me.Condition = condition
        Me.Result = result
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        ' Condition and result are written on one line.
        Return $"WHEN {Condition.Code(config)} THEN {Result.Code(config)}"
    End Function
End Class

Friend Class CaseWhenList
    Inherits ScriptNodeList(Of CaseItem)

    Sub New(item As CaseItem)
        MyBase.New(item)
    End Sub

    ''' <summary>
    ''' The WHEN list rule is right recursive: the item read before the list goes first.
    ''' </summary>
    Sub Add(item As CaseItem)
        ' For WHEN a, WHEN b, WHEN c the parser builds the list with c first, then adds b, then a.
        ' Inserting each at the front restores the order a, b, c.
        Items.Insert(0, item)
    End Sub

    Friend Function Subexpresiones() As IEnumerable(Of Expression)
        ' Each WHEN contributes its condition, then its result. Nothing entries are skipped.
        Return Items.SelectMany(Function(i) {i.Condition, i.Result}).Where(Function(e) e IsNot Nothing).ToList
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' One WHEN per line. CaseValue indents them.
        Return String.Join(vbCrLf, Items.Select(Function(i) i.Code(config).SQL))
    End Function
End Class

''' <summary>
''' CASE [value] WHEN ... THEN ... [ELSE ...] END
''' </summary>
Friend Class CaseValue
    Inherits Value
    Friend ReadOnly CaseExpression As Expression
    Friend ReadOnly WhenList As CaseWhenList
    Friend ReadOnly ElseExpression As Expression

    Sub New(value As Expression, whenList As CaseWhenList, elseExpression As Expression)
        Me.CaseExpression = value
        Me.WhenList = whenList
        Me.ElseExpression = elseExpression
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim sb As New Text.StringBuilder
        ' With a case expression this is the simple CASE form. Without one it is the searched
        ' form.
        sb.AppendLine(If(CaseExpression Is Nothing, "CASE", $"CASE {CaseExpression.Code(config)}"))
        sb.AppendLine(WhenList.Code(config).Tabulado)
        ' ELSE is written only when given, indented like the WHEN lines. END goes on its own line.
        If ElseExpression IsNot Nothing Then sb.AppendLine($"ELSE {ElseExpression.Code(config)}".Tabulado)
        sb.Append("END")
        Return sb.ToString
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        ' The parts are listed in written order: the case expression if any, then the condition
        ' and result of each WHEN, then ELSE if any.
        Dim lista As New List(Of Expression)
        If CaseExpression IsNot Nothing Then lista.Add(CaseExpression)
        For Each i In WhenList.Items
            lista.Add(i.Condition)
            lista.Add(i.Result)
        Next
        If ElseExpression IsNot Nothing Then lista.Add(ElseExpression)
        Return lista
    End Function
End Class

''' <summary>
''' LOAD table WITH strategy: an ETL load of a table by a declared strategy.
''' </summary>
Friend Class LoadStm
    Inherits SqlStm
    Friend ReadOnly Table As TableName
    Friend ReadOnly CreateTable As CreateTable
    Friend ReadOnly PartitionClause As PartitionClause
    Friend ReadOnly StrategyName As StrategyName
    Friend ReadOnly StrategyProperties As StrategyProperties
    Friend ReadOnly DeclareList As DeclareList
    Friend ReadOnly Source As Source

    Sub New(table As TableName, createTable As CreateTable, partition As PartitionClause, strategyName As StrategyName, properties As StrategyProperties, declares As DeclareList, source As Source)
        ' The target table is handed to the base with the Load instruction type. The same table is
        ' kept below for TableName.
        MyBase.New(InstructionType.Load, table)
        Me.Table = table
        Me.CreateTable = createTable
        Me.PartitionClause = partition
        Me.StrategyName = strategyName
        Me.StrategyProperties = properties
        Me.DeclareList = declares
        Me.Source = source
    End Sub

    ''' <summary>
    ''' Another name for Table, read as TableName.
    ''' </summary>
    Friend ReadOnly Property TableName As TableName
        Get
            Return Table
        End Get
    End Property
End Class

''' <summary>
''' CREATE [FACT] TABLE name (columns) [ROWS ...], CREATE TABLE name AS select, or the columns
''' an ALTER TABLE adds.
''' </summary>
Partial Friend Class CreateTable
    Inherits SqlStm
    Implements InformationNode, ICreateTable

    Friend Property TableName As TableName
    Friend ReadOnly CreateColumnList As CreateColumnList
    Friend ReadOnly Rows As RowsValue
    Friend ReadOnly AsSelect As SelectStm
    Public Property IsFactTable As Boolean Implements ICreateTable.IsFactTable
    Friend Property IfNotExits As Boolean
    Friend Property TipoCreateTable As CreateTableType

    ''' <summary>
    ''' Only the columns (the inline table of a LOAD).
    ''' </summary>
    Sub New(columns As CreateColumnList)
        ' This form names no table, so TableName stays Nothing. Because TableName is a property,
        ' it can still be set later.
        MyBase.New(InstructionType.CreateTable)
        Me.CreateColumnList = columns
    End Sub

    Sub New(isFactTable As Boolean, table As TableName, columns As CreateColumnList, rows As RowsValue)
        MyBase.New(InstructionType.CreateTable, table)
        Me.IsFactTable = isFactTable
        Me.TableName = table
        Me.CreateColumnList = columns
        Me.Rows = rows
    End Sub

    Sub New(isFactTable As Boolean, table As TableName, asSelect As SelectStm)
        MyBase.New(InstructionType.CreateTable, table)
        Me.IsFactTable = isFactTable
        Me.TableName = table
        Me.AsSelect = asSelect
    End Sub

    ''' <summary>
    ''' ALTER TABLE name ADD columns.
    ''' </summary>
    Sub New(table As TableName, columns As CreateColumnList)
        MyBase.New(InstructionType.CreateTable, table)
        Me.TableName = table
        Me.CreateColumnList = columns
        ' OnlyAlter makes SqlCode write an ALTER TABLE instead of a CREATE.
        Me.TipoCreateTable = CreateTableType.OnlyAlter
    End Sub

    Public ReadOnly Property Columns As IEnumerable(Of ColumnDefinition)
        Get
            ' An empty sequence when no column list was given, as in the AS SELECT form.
            If CreateColumnList Is Nothing Then Return {}
            Return CreateColumnList.Columns
        End Get
    End Property

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim sb As New Text.StringBuilder
        Dim nombre = TableName?.Code(config)
        ' In SQL the columns follow ALTER TABLE name ADD, each on an indented line.
        If TipoCreateTable = CreateTableType.OnlyAlter Then
            ' RenreVo writes the columns between parentheses, as it reads them.
            sb.AppendLine($"ALTER TABLE {nombre} {If(config.IsSql, "ADD", "(")}")
            sb.Append(CreateColumnList.Code(config).Tabulado)
            If Not config.IsSql Then sb.AppendLine().Append(")")
            Return sb.ToString
        End If
        ' The header is built in a fixed order. CreateOrReplace with a fact table and IfNotExits
        ' gives "CREATE OR REPLACE FACT TABLE IF NOT EXISTS" in RenreVo, and the same without FACT
        ' in SQL.
        Dim cabecera As String = "CREATE"
        If TipoCreateTable = CreateTableType.CreateOrAlter Then cabecera &= " OR ALTER"
        If TipoCreateTable = CreateTableType.CreateOrReplace Then cabecera &= " OR REPLACE"
        If IsFactTable AndAlso Not config.IsSql Then cabecera &= " FACT"
        cabecera &= " TABLE"
        If IfNotExits Then cabecera &= " IF NOT EXISTS"
        ' AS SELECT takes the place of the column list: the select is indented under "name AS".
        If AsSelect IsNot Nothing Then
            sb.AppendLine($"{cabecera} {nombre} AS")
            sb.Append(AsSelect.Code(config).SQL.Tabulado)
        Else
            sb.AppendLine($"{cabecera} {nombre} (")
            sb.AppendLine(CreateColumnList.Code(config).Tabulado)
            sb.Append(")")
            ' The ROWS part is RenreVo-only. Its trailing line breaks are trimmed so it stays
            ' after the closing parenthesis.
            If Rows IsNot Nothing AndAlso Not config.IsSql Then sb.Append(" " & Rows.Code(config).SQL.TrimCrLf)
        End If
        Return sb.ToString
    End Function

    Public Iterator Function Information() As IEnumerable(Of InformationItem) Implements InformationNode.Information
        ' The rows follow information-schema column names. The name parts are Nothing when the
        ' statement has no table, and the type is always BASE TABLE.
        Yield New InformationItem("TABLE_CATALOG", TableName?.DatabaseName())
        Yield New InformationItem("TABLE_SCHEMA", TableName?.Schema)
        Yield New InformationItem("TABLE_NAME", TableName?.Name)
        Yield New InformationItem("TABLE_TYPE", "BASE TABLE")
    End Function

    Private ReadOnly Property ICreateTable_TableName As IIdentifier Implements ICreateTable.TableName
        Get
            Return TableName
        End Get
    End Property

    Private Function ICreateTable_Columns() As IEnumerable(Of IColumn) Implements ICreateTable.Columns
        ' The column definitions are cast to IColumn and collected into a list.
        Return Columns.Cast(Of IColumn).ToList
    End Function

    Public Function ForeignTables() As IEnumerable(Of String) Implements ICreateTable.ForeignTables
        ' Each referenced table is listed once, by full name, and a reference to the table itself
        ' counts as well.
        Return Columns.Where(Function(c) c.ForeignKey IsNot Nothing).Select(Function(c) c.ForeignKey.ReferencedTable.FullName).Distinct.ToList
    End Function
End Class
