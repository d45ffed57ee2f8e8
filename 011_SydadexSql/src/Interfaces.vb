' Contracts for the object model: catalogs with their business items, tables, joins and security,
' parsed statements that render and transpile, and services the runtime supplies. Serialization is
' steered declaratively. An SDL attribute gives a type's serialized name and can set the one-line
' mode. Property attributes skip empty collections, default values, or the property altogether.
' Back-references to an owning catalog, table or diagram are the members marked NoSerialize.
' Statements form a tree through IInstruccion: Items and Parent link nodes, and Transpile turns a
' node into output text lines.
Imports System.ComponentModel

''' <summary>
''' Any select with a replaceable columns clause.
''' </summary>
Friend Interface CustomSelect
    Property Columns As ColumnsClause
End Interface

Public Interface IActiveDirectoryGroup
    Property GroupType As String
    Property Name As String
    Property DistinguishedName As String
    ''' <summary>
    ''' Takes a user name and returns group names as plain strings, not IActiveDirectoryGroup
    ''' objects.
    ''' </summary>
    Function FindGroupsOf(userName As String) As IEnumerable(Of String)
End Interface

Public Interface IActiveDirectoryUser
    Property Name As String
    Property FullName As String
End Interface

Public Interface IAtomicQuery
    ''' <summary>
    ''' Exposes one query both as RenreVo text and as SQL text, with its output columns split into
    ''' dimension names and measure names.
    ''' </summary>
    ReadOnly Property RenreVo As String
    ReadOnly Property SQL As String
    ReadOnly Property DimensionColumnNames As List(Of String)
    ReadOnly Property MeasureColumnNames As List(Of String)
End Interface

<SDL("Authorization", SerializationModes.InOneLine)>
Public Interface IAuthorization
    Property UserName As String
    Property Access As AccessType
    ''' <summary>
    ''' DisplayName is read-only, unlike UserName and Access, which the serialized one-line form can
    ''' set.
    ''' </summary>
    ReadOnly Property DisplayName As String
End Interface

Public Interface IBaseDirectory
    Property BaseDirectory As GenericPathString
End Interface

Friend Interface IBlock
    ReadOnly Property TryContent As IEnumerable(Of IInstruccion)
    ReadOnly Property CatchContent As IEnumerable(Of IInstruccion)
    Property IsTryCatch As Boolean
End Interface

<SDL("BUSINESS ITEM", SerializationModes.InOneLine)>
Public Interface IBusinessItem
    Inherits IContainer(Of IBusinessItem)
    Property Name As String
    Property Definition As IExpression
    <NoSerialize>
    Property Catalog As ICatalog
    <DontSerializeDefaultValue>
    Property IsGeographyDimension As Boolean
    <DontSerializeDefaultValue>
    Property GeographyType As GeographyType
    <DontSerializeDefaultValue>
    Property MapPath As String
    <DontSerializeDefaultValue>
    Property MapAttribute As String
    <DontSerializeEmpty>
    Property ForbiddenTables As IEnumerable(Of String)
    Property Guid As String
    ''' <summary>
    ''' Guid identifies the item; AlternativeGuids holds further identifiers as a mutable list.
    ''' </summary>
    Property AlternativeGuids As List(Of String)
    <DontSerializeEmpty>
    Property Authorizations As IEnumerable(Of IAuthorization)
End Interface

<SDL("DATABASE")>
Public Interface ICatalog
    Inherits IContainer(Of IBusinessItem)
    Property Name As String
    Property Guid As String
    Property DataSource As IDataSource
    <DontSerializeEmpty>
    Property Tables As List(Of ITable)
    <DontSerializeEmpty>
    Property Joins As List(Of IJoin)
    <DontSerializeEmpty>
    Property Authorizations As IEnumerable(Of IAuthorization)
    ''' <summary>
    ''' Together with DefaultValueAttribute, DontSerializeDefaultValue makes SQLServer the dialect
    ''' that needs no serialized entry.
    ''' </summary>
    <DontSerializeDefaultValue>
    <DefaultValueAttribute(SqlDialect.SQLServer)>
    Property Dialect As SqlDialect
End Interface

Public Interface ICmlElement
    Inherits IContainer(Of ICmlElement)
    Property Name As String
    Property Attributes As StringDictionary(Of IExpression)
End Interface

Public Interface IColumn
    ''' <summary>
    ''' Every member is a function rather than a property, so implementers may compute each answer
    ''' on demand.
    ''' </summary>
    Function Name() As String
    Function ColumnDataType() As String
    Function IsPK() As Boolean
    Function IsBK() As Boolean
    Function IsFK() As Boolean
    Function IsNotNull() As Boolean
    Function IsUnique() As Boolean
    Function IsNonUnique() As Boolean
    Function IsClustered() As Boolean
    Function DefaultValue() As String
    ''' <summary>
    ''' Holds the expression of a computed column; the default value is held separately as text.
    ''' </summary>
    Function ComputedExpression() As IExpression
End Interface

Friend Interface IConsultaMaterializada
    ''' <summary>
    ''' Both members take a Config, so the materialized SELECT and its unique columns can depend on
    ''' configuration.
    ''' </summary>
    Function SentenciaMaterializada(config As Config) As SelectStm
    Function UniqueConstraintColumns(config As Config) As IEnumerable(Of String)
    ReadOnly Property MaterializationName As TableName
    ReadOnly Property AliasName As TableAliasName
End Interface

Friend Interface ICreateColumn
    Function Name() As String
    Function CodeEnCreateTable(config As Config) As String
    ''' <summary>
    ''' Tells whether a column definition also calls for a foreign key constraint.
    ''' </summary>
    ReadOnly Property IsAddForeignKeyConstraint As Boolean
End Interface

Public Interface ICreateProcedure
    Inherits IInstruccion
    ReadOnly Property Name As IIdentifier
    ReadOnly Property IsMain As Boolean
    Function TargetTables() As IEnumerable(Of IIdentifier)
    ReadOnly Property Loads As IEnumerable(Of IEtlStatement)
    ReadOnly Property CreateProcedureName As String
    ''' <summary>Named after the table its body loads (the table's load-procedure name).</summary>
    ReadOnly Property Autonamed As Boolean?
    ''' <summary>The full name of the one table the body loads; Nothing when it loads none or several.</summary>
    ReadOnly Property BodyTableName As String
End Interface

Public Interface ICreateTable
    ReadOnly Property TableName As IIdentifier
    Function Columns() As IEnumerable(Of IColumn)
    Function ForeignTables() As IEnumerable(Of String)
    ''' <summary>
    ''' Unlike the read-only table name and column list, IsFactTable is settable.
    ''' </summary>
    Property IsFactTable As Boolean
End Interface

Public Interface ISydadexColumn
    Property Query As ISydadexConsulta
    Property Expression As IExpression
    Property [Alias] As String
    Property Formato As String
    Property IsCalculated As Boolean
    ReadOnly Property Tags As StringDictionary(Of Object)
    ''' <summary>A JSON item nested in the column (its rows under each parent row), or Nothing.</summary>
    Property JsonData As IJsonStatement
End Interface

Public Interface ISydadexConsulta
    Property Name As String
    Function RenreVo() As String
    Property Columns As IEnumerable(Of ISydadexColumn)
    Property OrderBy As IEnumerable(Of ISydadexOrderItem)
    Property Catalog As ICatalog
    Property Predicates As IExpression
    Property IsSelectAll As Boolean
    Property IsSelectDistinct As Boolean
    Property IsTop As Boolean
    Property IsPercent As Boolean
    ''' <summary>
    ''' TopLimit is read together with IsTop and IsPercent, either as a row count or as a
    ''' percentage.
    ''' </summary>
    Property TopLimit As Integer
    ''' <summary>
    ''' Checksnowflake is a plain settable flag on the query.
    ''' </summary>
    Property Checksnowflake As Boolean
End Interface

Public Interface ISydadexOrderItem
    Property Expression As IExpression
    Property IsDescending As Boolean
End Interface

''' <summary>
''' What only the program that runs the statements can answer (ValmeZo's RenreVoDynamic, found by
''' CurrentDomain.CreateConcreteType): a query's rows and columns on the context's connection.
''' </summary>
Public Interface IRenreVoDynamic
    Function ExecuteQuery(query As IStatement, context As TranspileContext) As DataTable
    Function GetColumns(query As IStatement, context As TranspileContext) As IEnumerable(Of IColumn)
    Function CreateOrAlterTableAsQuery(etl As IEtlStatement, context As TranspileContext) As IEnumerable(Of String)
    Function GetIdsByName(bi As IBusinessItem, memberName As String, context As TranspileContext) As IEnumerable(Of Object)
End Interface

Public Interface ISydadexViewActiveDirectory
    Function ActiveDirectoryUsers(groupName As String) As IEnumerable(Of IActiveDirectoryUser)
    Function ActiveDirectoryGroups(groupName As String) As IEnumerable(Of IActiveDirectoryGroup)
    Function ActiveDirectoryMyGroups() As IEnumerable(Of IActiveDirectoryGroup)
    Function ActiveDirectoryUserGroups(username As String) As IEnumerable(Of IActiveDirectoryGroup)
    ReadOnly Property CurrentUserName As String
    ReadOnly Property Root As IActiveDirectoryGroup
End Interface

Public Interface ICustomSerialize
    Function SerializeAs() As Object
End Interface

Public Interface IDataSource
    Property Name As String
    ''' <summary>
    ''' Here Dialect is nullable, whereas ICatalog.Dialect is not.
    ''' </summary>
    Property Dialect As SqlDialect?
End Interface

Friend Interface IDeserializable
    ''' <summary>
    ''' Unlike IDeserializer.Deserialize, this variant receives a Config.
    ''' </summary>
    Function Deserialize(config As Config) As Object
End Interface

Public Interface IDeserializer
    Function Deserialize() As Object
End Interface

Public Interface IDiagram
    ''' <summary>
    ''' Diagram nodes link to further nodes through Paths. DistanceFromCenter and Priority are
    ''' read-only, while IsReachableFromCenter can be set from outside. DiagramChanged lets
    ''' listeners react when a node changes.
    ''' </summary>
    Event DiagramChanged(sender As Object, args As EventArgs)
    Property Table As ITable
    Property Join As IJoin
    Property Paths As List(Of IDiagram)
    ReadOnly Property DistanceFromCenter As Integer
    ReadOnly Property Priority As Integer
    Property IsReachableFromCenter As Boolean
End Interface

<SDL("ERROR")>
Public Interface IError
    Property Message As String
    Property StackTrace As String
    ''' <summary>
    ''' The exception's type is kept as a Type beside its message and stack trace.
    ''' </summary>
    Property ExceptionType As Type
End Interface

<SDL("ETL OPTIONS")>
Public Interface IEtlOptions
    ''' <summary>
    ''' Each column name option names the audit or validity column that a load writes.
    ''' </summary>
    Property InsertedDateColumnName As String
    Property UpdatedDateColumnName As String
    Property DeletedDateColumnName As String
    Property StartDateColumnName As String
    Property EndDateColumnName As String
    ''' <summary>
    ''' Nullable, so a missing default end date is distinguishable from any real date.
    ''' </summary>
    Property DefaultEndDate As Date?
    ''' <summary>
    ''' The current date comes from an expression, not a fixed value.
    ''' </summary>
    Property CurrentDateExpression As IExpression
    Property CreateProcedureExtendedProperties As Boolean
End Interface

Public Interface IEtlStatement
    Inherits IInstruccion
    ''' <summary>
    ''' EtlType is the only settable member of a load; target, source and strategy flags are
    ''' read-only.
    ''' </summary>
    Property EtlType As EtlType
    ReadOnly Property TargetTable As IIdentifier
    ReadOnly Property IdentityColumn As String
    ReadOnly Property IsIdentityColumnClustered As Boolean
    ReadOnly Property Source As ISource
    ReadOnly Property StrategyName As String
    ReadOnly Property AddColumns As Boolean
    ''' <summary>
    ''' AddColumns and AddBusinessKey are flags that match the ADD COLUMNS and ADD BUSINESS KEY
    ''' entries of AddStrategyType.
    ''' </summary>
    ReadOnly Property AddBusinessKey As Boolean
    ''' <summary>The CREATE TABLE of the target the load states, if any.</summary>
    ReadOnly Property CreateTable As ICreateTable
    ''' <summary>Whether the load creates its target table (a strategy with ADD CREATE TABLE).</summary>
    ReadOnly Property AddCreateTable As Boolean
End Interface

Friend Interface IEvaluable
    ''' <summary>
    ''' Evaluate returns an untyped object computed under the given Config.
    ''' </summary>
    Function Evaluate(config As Config) As Object
End Interface

Public Interface IExpression
    ''' <summary>
    ''' The only member every expression must offer is its RenreVo text.
    ''' </summary>
    Function RenreVo() As String
End Interface

''' <summary>
''' High serialization priority: a type that is both this and IExpression (IExpression(Of T)) is
''' written and read as an expression-or-value (ExpressionOfSerializer, CreateExpressionOrValue),
''' not by ExpressionSerializer, whose value constructor builds an IExpression(Of Object) again.
''' </summary>
<SerializationPriority(SerializationPriorities.High)>
Public Interface IExpressionOfValue
    Property ObjectValue As Object
    Property Expression As IExpression
End Interface

Public Interface IFileSystemSerializer
    Property BaseDirectory As GenericPathString
End Interface

Public Interface IForeignConstraint
    ReadOnly Property Name As String
    ReadOnly Property ReferencedTable As IIdentifier
    ReadOnly Property ReferencedColumns As IEnumerable(Of String)
    ''' <summary>
    ''' Pairs the referenced table and its columns with the delete option the constraint declares.
    ''' </summary>
    ReadOnly Property OnDeleteOption As OnDeleteOptions
End Interface

Public Interface IGenericObject
    ''' <summary>
    ''' Value is a function returning an untyped object.
    ''' </summary>
    Function Value() As Object
End Interface

Public Interface IIdentificable
    Property Guid As String
End Interface

Public Interface IIdentifier
    ReadOnly Property [Type] As IdentifierType
    ReadOnly Property FullName As String
    ReadOnly Property Schema As String
    ReadOnly Property Name As String
End Interface

Public Interface IIndex
    ''' <summary>
    ''' An index is described by two identifiers: its own name and the table it belongs to.
    ''' </summary>
    ReadOnly Property IndexName As IIdentifier
    ReadOnly Property TableName As IIdentifier
End Interface

Public Interface IInitialize
    Sub Initialize(opt As InitializationOptions)
End Interface

Public Interface IInstruccion
    ''' <summary>
    ''' StatementType and StatementSubtype are plain strings, separate from the Type property of
    ''' InstructionType.
    ''' </summary>
    Function StatementType() As String
    Function StatementSubtype() As String
    Function RenreVo() As String
    Function Items() As IEnumerable(Of IInstruccion)
    Function Identifiers() As IEnumerable(Of IIdentifier)
    ''' <summary>
    ''' sharedContext is optional and defaults to Nothing. One instruction can yield several output
    ''' text lines.
    ''' </summary>
    Function Transpile(Optional sharedContext As ISharedContext = Nothing) As IEnumerable(Of String)
    ReadOnly Property Location As Location
    ReadOnly Property [Type] As InstructionType
    ReadOnly Property MainIdentifier As IIdentifier
    ''' <summary>
    ''' Parent links a node upward, while Items lists the nodes below it.
    ''' </summary>
    ReadOnly Property Parent As IInstruccion
End Interface

<SDL("JOIN", SerializationModes.InOneLine)>
Public Interface IJoin
    ''' <summary>
    ''' The aliases are settable properties, whereas Table1 and Table2 are functions that return the
    ''' tables.
    ''' </summary>
    Property TableAlias1 As String
    Property TableAlias2 As String
    Function Table1() As ITable
    Function Table2() As ITable
    Property JoinType As JoinType
    Property Predicate As IExpression
    ''' <summary>
    ''' The USING column lists per side are skipped when empty.
    ''' </summary>
    <DontSerializeEmpty>
    Property UsingColumnsTable1 As IEnumerable(Of String)
    <DontSerializeEmpty>
    Property UsingColumnsTable2 As IEnumerable(Of String)
    <NoSerialize>
    Property Catalog As ICatalog
    ''' <summary>
    ''' A Priority of 0 is the default and is left out of the serialized line.
    ''' </summary>
    <DontSerializeDefaultValue>
    <DefaultValueAttribute(0)>
    Property Priority As Integer
End Interface

Public Interface INullNotNullConstraint
    ReadOnly Property IsNotNull As Boolean
End Interface

Public Interface IParseOptions
    Property SqlDialect As SqlDialect
    Property AllowCrossJoins As Boolean
    Property Variables As IEnumerable(Of ISqlVariable)
    ''' <summary>
    ''' DeepPredicates groups expression lists under string keys.
    ''' </summary>
    Property DeepPredicates As StringDictionary(Of List(Of IExpression))
End Interface

Friend Interface IProcedureBody
    ''' <summary>
    ''' Yields the DML statements of a procedure body as script nodes.
    ''' </summary>
    Function SentenciasDml() As IEnumerable(Of ScriptNode)
End Interface

<SDL("REPLACEMENT", SerializationModes.InOneLine)>
Public Interface IReplacement
    Property Key As String
    Property Value As String
End Interface

Friend Interface ISDL
    ''' <summary>
    ''' Exposes the same two values the SDL attribute takes in this file: a serialization mode and a
    ''' name.
    ''' </summary>
    ReadOnly Property SerializationMode As SerializationModes
    ReadOnly Property Name As String
End Interface

Public Interface ISerializer
    Function Serialize() As String
    ''' <summary>
    ''' A serializer offers two outputs: plain text from Serialize and a tabular form from
    ''' SerializeTabular.
    ''' </summary>
    Function SerializeTabular() As String
End Interface

Public Interface ISharedContext
    ''' <summary>
    ''' Replacements is a list of the concrete Replacement class, not of IReplacement.
    ''' </summary>
    Property Replacements As List(Of Replacement)
    Property Catalogs As IEnumerable(Of ICatalog)
    Property Connection As IDataSource
    Property EtlOptions As IEtlOptions
    Property ParseOptions As IParseOptions
    ReadOnly Property AssemblyShortDescription As String
    ''' <summary>
    ''' PendingBulks is a mutable list carried along in the shared context.
    ''' </summary>
    Property PendingBulks As List(Of PendingBulk)
    Property DataSources As IEnumerable(Of IDataSource)
End Interface

Public Interface ISource
    ReadOnly Property MaterializeInto As Materialize
    ''' <summary>
    ''' MaterializeInto gives the target; Materialize is a separate yes/no flag.
    ''' </summary>
    ReadOnly Property Materialize As Boolean
    ReadOnly Property Query As ISydadexConsulta
End Interface

Friend Interface ISql
    Property Nombre As String
    Function SQL(config As Config) As String
    ''' <summary>
    ''' A named SQL fragment renders its text under a Config and reports whether it is a SELECT.
    ''' </summary>
    Function EsSelect() As Boolean
End Interface

<SDL("VARIABLE", SerializationModes.InOneLine)>
Public Interface ISqlVariable
    Property DataType As String
    Property Expression As IExpression
    Property Name As String
End Interface

<SDL("TABLE", SerializationModes.InOneLine)>
Public Interface ITable
    Property TableAlias As String
    Property TableName As String
    ''' <summary>
    ''' A table is given either by name or by a subquery; the time-table columns name its year,
    ''' quarter and month columns.
    ''' </summary>
    Property Subquery As ISydadexConsulta
    <DontSerializeEmpty>
    Property PkColumns As IEnumerable(Of String)
    <DontSerializeDefaultValue>
    Property IsTimeTable As Boolean
    Property YearColumn As String
    Property QuarterColumn As String
    Property MonthColumn As String
    <DontSerializeEmpty>
    Property OrderColumns As IEnumerable(Of String)
    Property DetailTableAlias As String
    <DontSerializeEmpty>
    Property AdditionalTables As IEnumerable(Of String)
    Property SecurityJoin As IJoin
    <DontSerializeDefaultValue>
    Property RowsCount As Integer
    Property WhereClause As IExpression
    <DontSerializeEmpty>
    <DontSerializeInOneLine>
    Property TableColumns As IEnumerable(Of ITableColumn)
    <NoSerialize>
    Property Catalog As ICatalog
    ''' <summary>
    ''' Catalog, Diagram and Materialize are all marked NoSerialize.
    ''' </summary>
    <NoSerialize>
    Property Diagram As IDiagram
    <NoSerialize>
    Property Materialize As Boolean
End Interface

<SDL("TABLE COLUMN", SerializationModes.InOneLine)>
Public Interface ITableColumn
    <NoSerialize>
    Property Table As ITable
    Property Name As String
    Property Guid As String
    ''' <summary>The expression of a calculated column (Nothing for a stored one).</summary>
    Property Expression As IExpression
End Interface

Friend Interface InformationNode
    ''' <summary>
    ''' Information returns a sequence of InformationItem for the node.
    ''' </summary>
    Function Information() As IEnumerable(Of InformationItem)
End Interface
