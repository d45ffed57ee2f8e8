' Base class for parsed statements that records the instruction kind and an optional main
' identifier, and routes the IStatement members to its own members. Transpile makes a shared
' context when none is given and passes it to SetCatalogs before generating SQL. It then applies
' that context's replacements to each SQL text and returns the texts as a list. Parent climbs the
' node chain to the nearest enclosing statement.
Imports System.Text.Encoding
Imports System.Text.Json.Serialization
Imports Sydadex.Net
Imports Sydadex.Sql.Functions

Public MustInherit Class SqlStm
    Inherits ScriptNode
    Implements IStatement


    Private ReadOnly InstructionType As InstructionType


    Protected Sub New(t As InstructionType)
        Me.New(t, Nothing)
    End Sub

    Protected Sub New(t As InstructionType, mainIdentifier As IIdentifier)
        Me.InstructionType = t
        Me._MainIdentifier = mainIdentifier
    End Sub


    Protected ReadOnly Property StatmentTextPosition As TextPosition
        Get
            Return Me.TextPosition
        End Get
    End Property

    Friend ReadOnly Property Type As InstructionType
        Get
            Return Me.InstructionType
        End Get
    End Property

    Friend ReadOnly Property StatementType As String
        Get
            Return Type.DescriptionAttribute
        End Get
    End Property


    ''' <summary>
    ''' Subclasses may override this to give a finer label; by default it is the same description as
    ''' StatementType.
    ''' </summary>
    Friend Overridable ReadOnly Property StatementSubtype As String
        Get
            Return Me.StatementType
        End Get
    End Property

    Friend _MainIdentifier As IIdentifier
    Friend ReadOnly Property MainIdentifier As IIdentifier Implements IStatement.MainIdentifier
        Get
            Return _MainIdentifier
        End Get
    End Property

    Friend ReadOnly Property RenreVo As String
        Get
            ' A fresh Config whose OutputType is RenreVo renders the statement in the tool's own
            ' syntax.
            Return CStr(RenreVoCode(New Config With {.OutputType = CodeType.RenreVo}))
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el texto traducido a la sintaxis SQL del dialecto especificado
    ''' </summary>
    ''' <returns></returns>
    Friend Function Transpile(Optional sharedContext As ISharedContext = Nothing) As IEnumerable(Of String)
        ' SetCatalogs and SQLs both receive the context, so a new SharedContext is created here
        ' rather than passing Nothing on.
        If sharedContext Is Nothing Then sharedContext = New SharedContext
        ' This runs before SQLs, and both calls work on the same context instance.
        Me.SetCatalogs(sharedContext)
        Dim replacements = sharedContext?.Replacements
        ' ToList runs the generation and the replacements once, here, instead of on each
        ' enumeration by the caller.
        Return Me.SQLs(sharedContext).Select(Function(s) s.SQL.Replace(replacements)).ToList
    End Function

    Private Function Transpile1(sharedContext As ISharedContext) As IEnumerable(Of String) Implements IStatement.Transpile
        Return Transpile(sharedContext)
    End Function


    Public Overridable ReadOnly Property Items As IEnumerable(Of IStatement) Implements IStatement.Items
        Get
            Return SubInstrucciones
        End Get
    End Property

    Protected Function Identificadores1() As IEnumerable(Of IIdentifier)
        Return IIdentifiers
    End Function

    Private Function Identificadores() As IEnumerable(Of IIdentifier) Implements IStatement.Identifiers
        Return Identificadores1()
    End Function

    Protected ReadOnly Property Parent As IStatement
        Get
            Dim p As ScriptNode = Me
            ' The climb starts from this node's own parent, so the statement itself is never
            ' returned; the result is Nothing when no ancestor is a statement.
            Do While p IsNot Nothing
                p = p.Padre
                If TypeOf p Is IStatement Then Return p
            Loop
            Return Nothing
        End Get
    End Property


End Class
