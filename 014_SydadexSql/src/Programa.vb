''' <summary>
''' Acts as the root statement of a parsed program by wrapping a StatementList whose Statements form
''' Items. Its Type is Program, and it reports no parent, no main identifier and empty type strings.
''' Identifiers and Transpile visit Items in order and flatten each statement's results. CodigoSql
''' joins the transpiled pieces with a blank line between them, and RenreVo joins each item's
''' RenreVo the same way. CreateProcedures keeps only items whose Type is CreateProcedure, casts
''' them and returns a new list. Codes passes straight to the StatementList, Value returns that
''' list, and Subexpresiones is always empty.
''' </summary>
Public Class Programa
    Inherits bp
    Implements IStatement

    Friend ReadOnly StatementList As StatementList

    Public Overloads ReadOnly Property Location As Location Implements IStatement.Location
        Get
            Return MyBase.Location
        End Get
    End Property

    Friend Sub New()
        Me.New(New StatementList())
    End Sub

    Friend Sub New(ByVal data As StatementList)
        StatementList = data
    End Sub

    Public ReadOnly Property Type As InstructionType Implements IStatement.Type
        Get
            Return InstructionType.Program
        End Get
    End Property

    Public ReadOnly Property MainIdentifier As IIdentifier Implements IStatement.MainIdentifier
        Get
            Return Nothing
        End Get
    End Property

        Friend Function CreateProcedures() As IEnumerable(Of CreateProcedureStm)
            Return Items.Where(Function(i) i.Type = InstructionType.CreateProcedure).Select(Function(i) DirectCast(i, CreateProcedureStm)).ToList
        End Function

        Friend ReadOnly Property Items() As IEnumerable(Of IStatement)
            Get
                Return StatementList.Statements
            End Get
        End Property

    Public Overloads Function Identifiers() As IEnumerable(Of IIdentifier) Implements IStatement.Identifiers
        Return Items.SelectMany(Function(i) i.Identifiers)
    End Function

    Friend Overloads Function Transpile(Optional sharedContext As ISharedContext = Nothing) As IEnumerable(Of String)
        Return Items.SelectMany(Function(i) i.Transpile(sharedContext))
    End Function

    Private Function IStatement_Transpile(sharedContext As ISharedContext) As IEnumerable(Of String) Implements IStatement.Transpile
        Return Me.Transpile(sharedContext)
    End Function

    Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
        Return StatementList.Codes(config)
    End Function

    Public Function CodigoSql() As String
        Return String.Join(vbCrLf & vbCrLf, Me.Transpile())
    End Function

    Public ReadOnly Property RenreVo As String Implements IStatement.RenreVo
        Get
            Return String.Join(vbCrLf & vbCrLf, Items.Select(Function(i) i.RenreVo))
        End Get
    End Property

    Public ReadOnly Property Parent As IStatement Implements IStatement.Parent
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property StatementSubtype As String Implements IStatement.StatementSubtype
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property StatementType As String Implements IStatement.StatementType
        Get
            Return String.Empty
        End Get
    End Property

    Public Overrides Function Value() As Object
        Return StatementList
    End Function

    Friend Overrides Function Deserialize(config As Config) As Object
        Return SubInstrucciones
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function

End Class
