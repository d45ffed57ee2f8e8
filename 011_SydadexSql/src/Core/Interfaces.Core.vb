''' <summary>
''' A parsed statement as the upper layers see it (the newer form of IInstruccion).
''' </summary>
Public Interface IStatement
    ReadOnly Property Location As Location
    ReadOnly Property [Type] As InstructionType
    ReadOnly Property MainIdentifier As IIdentifier
    Function Identifiers() As IEnumerable(Of IIdentifier)
    Function Transpile(Optional sharedContext As ISharedContext = Nothing) As IEnumerable(Of String)
    ReadOnly Property RenreVo As String
    ReadOnly Property Parent As IStatement
    ReadOnly Property StatementSubtype As String
    ReadOnly Property StatementType As String
    ReadOnly Property Items As IEnumerable(Of IStatement)
    ''' <summary>Where the statement starts in its text (its Location; Nothing when the parser gave none).</summary>
    ReadOnly Property StatmentTextPosition As TextPosition
    ''' <summary>The statements directly inside this one (not the ones nested in them).</summary>
    Function SubInstrucciones() As IEnumerable(Of IStatement)
End Interface

''' <summary>
''' A statement that stands for a query; Query is the query it runs.
''' </summary>
Public Interface IQueryStatement
    Inherits IStatement
    ReadOnly Property Query As IQueryStatement
End Interface

''' <summary>
''' Marks the statements that are queries (select, union, combine).
''' </summary>
Public Interface IQueryInstruction
End Interface

''' <summary>
''' A node that writes itself as code.
''' </summary>
Friend Interface QueryCode
    Function Code(config As Config) As SqlString
End Interface

''' <summary>
''' The FROM part of a generated statement.
''' </summary>
Friend Interface IClausulaFrom
    Inherits QueryCode
End Interface

''' <summary>
''' Marks a class whose members are all shared.
''' </summary>
Public Interface IStatic
End Interface

''' <summary>
''' Where an object was read from.
''' </summary>
Public Interface ISharedLocation
End Interface

Public Interface IWithSourceLocation
    Property SourceFileLocation As ISharedLocation
End Interface

Public Interface IShortDescription
    ReadOnly Property ShortDescription As String
End Interface

''' <summary>
''' A message of the log: a text with its style, or a timed step that ends with Finish.
''' </summary>
Public Interface ILogMessage
    Inherits IDisposable
    Property [Date] As Date
    Property Text As String
    Property Style As MessageStyle
    ReadOnly Property Exception As Exception
    ReadOnly Property IsTimed As Boolean
    ReadOnly Property EndDate As Date?
    Sub Finish(Optional text As String = Nothing)
End Interface

''' <summary>
''' A function name that is the same in every dialect.
''' </summary>
Friend Interface IAnsiFunctionName
End Interface

''' <summary>
''' Marks the classes that are stored as entities.
''' </summary>
Public Interface IEntity
End Interface

''' <summary>
''' An expression or a value of type T (ExpressionOfValue holds one of them).
''' </summary>
Public Interface IExpression(Of T)
    Inherits IExpression, IExpressionOfValue
    Property Value As T
End Interface

''' <summary>
''' An object that holds child items of type T.
''' </summary>
Public Interface IContainer(Of T)
    Property Items As IEnumerable(Of T)
End Interface
