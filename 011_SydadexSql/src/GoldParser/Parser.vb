' Drives the LALR tables over the lexer's tokens, one step per Parse call, so the caller can act
' on each token read and each reduction. The stack holds tokens whose LalrState is the state
' entered after them, starting from a holder token in state 0. Lookahead is Nothing when the next
' token must be read; a token is returned when read and only acted on in the following call. A ';'
' missing before the end or a ')' is supplied by a synthetic token, while the real one waits in
' Resumed until the ';' is shifted.
Imports System.IO

Namespace GoldParser

    ''' <summary>
    ''' LALR(1) driver. Each call to Parse runs until something the caller must see: a token read, a
    ''' reduction (by rule index, in CurrentReduction), the accept, or an error.
    ''' </summary>
    Partial Friend Class Parser

        Private ReadOnly Lexer As Lexer
        Private ReadOnly Stack As New List(Of Token)
        Private Lookahead As Token
        ''' <summary>The token a ';' was taken as read before, read again once the ';' is shifted.</summary>
        Private SemicolonTakenBefore, Resumed As Token

        Public Sub New(input As String, grammar As Grammar)
            Me.New(New List(Of (Text As String, File As FileInfo)) From {(input, Nothing)}, grammar)
        End Sub

        Private Sub New(sources As List(Of (Text As String, File As FileInfo)), grammar As Grammar)
            ParserGrammar = grammar
            RenreVo = String.Join(vbCrLf, sources.Select(Function(s) s.Text))
            Lexer = New Lexer(grammar, sources)
            ' The bottom token only carries state 0 for the first action lookup.
            Stack.Add(New Token(grammar.StartSymbol, Nothing) With {.LalrState = grammar.LalrStateTable(0)})
        End Sub

        Public ReadOnly Property ParserGrammar As Grammar
        ''' <summary>The source text parsed (the files joined by line ends).</summary>
        Public ReadOnly Property RenreVo As String
        Public ReadOnly Property CurrentToken As Token
        Public ReadOnly Property CurrentReduction As Reduction
        Public Property LastToken As Token

        ''' <summary>
        ''' The live stack, bottom first, so later shifts and reductions show up in it.
        ''' </summary>
        Public ReadOnly Property StackTokens As IEnumerable(Of Token)
            Get
                Return Stack
            End Get
        End Property

        ''' <summary>Where the parser stands: the place of the token read last.</summary>
        Public ReadOnly Property Location As Location
            Get
                Return CurrentToken?.Location
            End Get
        End Property

        Public Function Parse() As ParseMessage
            Do
                If Lookahead Is Nothing Then
                    ' The token is returned as TokenRead before any action is taken on it. Error
                    ' tokens stop here, and the lexer's flag decides between the two error
                    ' messages.
                    Lookahead = Lexer.NextToken()
                    _CurrentToken = Lookahead
                    If Lookahead.SymbolType = SymbolType.Error Then Return If(Lexer.CommentError, ParseMessage.CommentError, ParseMessage.LexicalError)
                    Return ParseMessage.TokenRead
                End If
                Dim action = Stack.Last.LalrState.GetActionBySymbolIndex(Lookahead.Symbol.Index)
                ' SemicolonTakenBefore is compared by reference, so a ';' is inserted at most once
                ' before a given token. If there is still no action on that token after the ';'
                ' has been shifted, the next pass falls through to SyntaxError.
                If action Is Nothing AndAlso (Lookahead.SymbolType = SymbolType.End OrElse Lookahead.Name = ")") AndAlso SemicolonTakenBefore IsNot Lookahead Then
                    ' A statement the grammar closes with ';' (a SELECT without FROM) may end the input
                    ' or a parenthesis without it: the ';' is taken as read there, once.
                    Dim semi = ParserGrammar.SymbolTable.FirstOrDefault(Function(s) s.Name = ";" AndAlso s.SymbolType = SymbolType.Terminal)
                    If semi IsNot Nothing AndAlso Stack.Last.LalrState.GetActionBySymbolIndex(semi.Index) IsNot Nothing Then
                        SemicolonTakenBefore = Lookahead : Resumed = Lookahead
                        ' The synthetic ';' takes the real token's location and column, so
                        ' reductions and errors point there.
                        Lookahead = New Token(semi, ";") With {.Location = Lookahead.Location, .Column = Lookahead.Column}
                        Continue Do
                    End If
                End If
                If action Is Nothing Then Return ParseMessage.SyntaxError
                Select Case action.Action
                    Case LalrAction.Shift
                        Lookahead.LalrState = ParserGrammar.LalrStateTable(action.Value)
                        Stack.Add(Lookahead)
                        ' Resumed is Nothing except right after the synthetic ';' is shifted, so
                        ' this normally asks for a fresh token and otherwise restores the stashed
                        ' one. Reductions leave Lookahead untouched, so the ';' may wait through
                        ' several reductions before it is shifted.
                        Lookahead = Resumed : Resumed = Nothing
                    Case LalrAction.Reduce
                        Dim rule = ParserGrammar.RuleTable(action.Value)
                        ' The rule's tokens are the top rule.Count entries, in source order. An
                        ' empty rule takes none, and its reduction then has no location.
                        Dim tokens = Stack.GetRange(Stack.Count - rule.Count, rule.Count)
                        Stack.RemoveRange(Stack.Count - rule.Count, rule.Count)
                        Dim reduction As New Reduction(rule, tokens)
                        Dim head As New Token(rule.NonTerminal, reduction)
                        ' The goto comes from the state uncovered by the pop.
                        Dim target = Stack.Last.LalrState.GetActionBySymbolIndex(rule.NonTerminal.Index)
                        If target Is Nothing Then Return ParseMessage.InternalError
                        head.LalrState = ParserGrammar.LalrStateTable(target.Value)
                        Stack.Add(head)
                        _CurrentReduction = reduction
                        Return ParseMessage.Reduction
                    Case LalrAction.Accept
                        Return ParseMessage.Accept
                    Case Else
                        Return ParseMessage.InternalError
                End Select
            Loop
        End Function

    End Class

    Friend Class Token

        Public Sub New(symbol As Symbol, data As Object)
            Me.Symbol = symbol
            Me.Data = data
        End Sub

        Public ReadOnly Property Symbol As Symbol
        ''' <summary>The text read for a terminal; the Reduction for a nonterminal.</summary>
        Public Property Data As Object
        Public Property LalrState As LalrState
        Public Property Column As Integer

        Public ReadOnly Property Name As String
            Get
                Return Symbol.Name
            End Get
        End Property

        Public ReadOnly Property SymbolType As SymbolType
            Get
                Return Symbol.SymbolType
            End Get
        End Property

        Public ReadOnly Property Reduction As Reduction
            Get
                Return TryCast(Data, Reduction)
            End Get
        End Property

        Private _Location As Location
        ''' <summary>Where the token starts; for a nonterminal, where its first token starts.</summary>
        Public Property Location As Location
            Get
                ' Unless a location was set, a nonterminal takes the first located token under it,
                ' searching through nested reductions.
                Return If(_Location, Reduction?.Location)
            End Get
            Set(value As Location)
                _Location = value
            End Set
        End Property

        Friend ReadOnly Property LastLocation As Location
            Get
                ' A terminal gives its own location; a nonterminal gives the last located token in
                ' its reduction, found the same way through nested reductions.
                Return If(Reduction Is Nothing, _Location, Reduction.LastLocation)
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' A terminal shows the text it was read from; a nonterminal shows its symbol.
            Return If(Reduction Is Nothing, CStr(Data), Symbol.ToString)
        End Function

    End Class

    Friend Class Reduction

        Public Sub New(rule As Rule, tokens As List(Of Token))
            Me.Rule = rule
            Me.Tokens = tokens
        End Sub

        Public ReadOnly Property Rule As Rule
        Public ReadOnly Property Tokens As List(Of Token)
        ''' <summary>The object the caller built for this reduction.</summary>
        Public Property Tag As Object

        Public ReadOnly Property Location As Location
            Get
                Return Tokens.Select(Function(t) t.Location).FirstOrDefault(Function(l) l IsNot Nothing)
            End Get
        End Property

        Public ReadOnly Property LastLocation As Location
            Get
                ' Tokens without a location, such as those of empty reductions, are passed over
                ' from the end backwards.
                Return Tokens.Select(Function(t) t.LastLocation).LastOrDefault(Function(l) l IsNot Nothing)
            End Get
        End Property

    End Class

End Namespace
