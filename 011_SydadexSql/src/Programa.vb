''' <summary>
''' Acts as the root node of a parsed program, with no parent and no main identifier, wrapping a
''' StatementList whose instructions are its children. Identifiers, Transpile and RenreVo apply the
''' same call to each child in order and flatten the results. CodigoSql and RenreVo join the pieces
''' with a blank line between them. CreateProcedures picks the children whose type is
''' CreateProcedure and casts them. Codes passes the config through to the statement list, Value
''' returns that list, and Subexpresiones is always empty.
''' </summary>
Public Class Programa
    Inherits Instruccion
    Implements IInstruccion

    Friend ReadOnly StatementList As StatementList

    Public Shadows ReadOnly Property Location As Location Implements IInstruccion.Location
        Get
            Return MyBase.Location
        End Get
    End Property

#Region "Constructores"

    Friend Sub New()
        MyClass.New(New StatementList())
    End Sub

    Friend Sub New(data As StatementList)
        Me.StatementList = data
    End Sub

#End Region

    Public ReadOnly Property Type As InstructionType Implements IInstruccion.Type
        Get
            Return InstructionType.Program
        End Get
    End Property

    Public ReadOnly Property MainIdentifier As IIdentifier Implements IInstruccion.MainIdentifier
        Get
            Return Nothing
        End Get
    End Property

    Friend Function CreateProcedures() As IEnumerable(Of CreateProcedureStm)
        Return Items.Where(Function(i) i.Type = InstructionType.CreateProcedure).Select(Function(i) CType(i, CreateProcedureStm)).ToList
    End Function

    Friend Function Items() As IEnumerable(Of IInstruccion) Implements IInstruccion.Items
        Return Me.StatementList.Instrucciones
    End Function
    
    Public Function Identifiers() As IEnumerable(Of IIdentifier) Implements IInstruccion.Identifiers
        Return Items.SelectMany(Function(i) i.Identifiers)
    End Function

    Friend Function Transpile(Optional sharedContext As ISharedContext = Nothing) As IEnumerable(Of String) Implements IInstruccion.Transpile
        Return Items.SelectMany(Function(i) i.Transpile(sharedContext))
    End Function

    Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
        Return StatementList.Codes(config)
    End Function

    Public Function CodigoSql() As String
        Return String.Join(vbCrLf & vbCrLf, Transpile)
    End Function

    Public Function RenreVo() As String Implements IInstruccion.RenreVo
        Return String.Join(vbCrLf & vbCrLf, Items.Select(Function(i) i.RenreVo))
    End Function

    Public ReadOnly Property Parent As IInstruccion Implements IInstruccion.Parent
        Get
            Return Nothing
        End Get
    End Property

    Public Function StatementSubtype() As String Implements IInstruccion.StatementSubtype
        Return String.Empty
    End Function

    Public Function StatementType() As String Implements IInstruccion.StatementType
        Return String.Empty
    End Function

#Region "Value y Subexpresiones"

    Public Overrides Function Value() As Object
        Return Me.StatementList
    End Function

    Friend Overrides Function Deserialize(Config As Config) As Object
        Return SubInstrucciones
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function

#End Region

End Class
