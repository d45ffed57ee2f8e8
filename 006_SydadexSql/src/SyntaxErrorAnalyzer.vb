' Turns a parse failure into a SyntaxErrorException with a specific code by probing the LALR
' tables instead of reporting a generic error. CreateException tries its patterns in a fixed
' order: a statement ended after a SELECT with no FROM, an INTO where FROM could have come, a
' reserved word in a column alias position, and a reserved word just consumed. If none matches it
' falls back to CSQL0100. Each probe copies the parser's stack of LALR states into a new list and
' replays shifts and reduces on that copy, so the real parser's stack is left as it was.
Imports Sydadex.Sql.GoldParser

Friend Class SyntaxErrorAnalyzer

    Const SelectWithoutFromRule As String = "<Select Stm> ::= <With Stm> SELECT <Columns> ;"
    Private ReadOnly Parser As RenreVoParser
    Private ReadOnly LastToken As Token

    Public Sub New(parser As RenreVoParser, lastToken As Token)
        Me.Parser = parser
        Me.LastToken = lastToken
    End Sub

    Public Function CreateException() As Exception

        ' caso select * from t; y error en el end
        If LastToken IsNot Nothing AndAlso
            Parser.CurrentToken.SymbolType = GoldParser.SymbolType.End AndAlso
            RuleCompletedBy(";")?.ToString = SelectWithoutFromRule Then
            ' Uses the last token's location, not the parser's, so the error points at the token
            ' before the end of input.
            Return New SyntaxErrorException("CSQL0104", LastToken.Location) With {.RenreVo = Parser.RenreVo}
        End If

        ' caso INTO ... FROM ...
        If LastToken IsNot Nothing AndAlso
           Parser.CurrentToken.Name = "INTO" AndAlso
           Accepts("FROM") Then
            Return New SyntaxErrorException("CSQL0109", LastToken.Location) With {.RenreVo = Parser.RenreVo}
        End If

        ' palabra reservada usada sin escapar como identificador
        Dim reserved = ReservedWord(Parser.CurrentToken)
        ' This check runs before the consumed-word check, so a reserved word at the current
        ' position is reported first.
        If reserved IsNot Nothing AndAlso
           IsColumnAliasPosition() Then
            Return New SyntaxErrorException("CSQL0112", Parser.Location, reserved) With {.RenreVo = Parser.RenreVo}
        End If
        ' el error ocurre tras consumir la palabra reservada
        reserved = ReservedWord(LastToken)
        If reserved IsNot Nothing AndAlso
           Parser.CurrentToken.SymbolType <> GoldParser.SymbolType.End Then
            Return New SyntaxErrorException("CSQL0113", Parser.Location, reserved) With {.RenreVo = Parser.RenreVo}
        End If

        ' LastToken may be Nothing, in which case Nothing is passed as the message argument.
        Return New SyntaxErrorException("CSQL0100", Parser.Location, CStr(LastToken?.Data)) With {.RenreVo = Parser.RenreVo}

    End Function

    ''' <summary>
    ''' Returns the token text only for a terminal whose text equals its symbol name, ignoring case,
    ''' and is a keyword: "from" read as symbol FROM gives "from". Anything else gives Nothing.
    ''' </summary>
    Private Shared Function ReservedWord(token As GoldParser.Token) As String
        If token Is Nothing OrElse token.SymbolType <> GoldParser.SymbolType.Terminal Then Return Nothing
        Dim value = CStr(token.Data)
        If value IsNot Nothing AndAlso String.Equals(value, token.Name, StringComparison.OrdinalIgnoreCase) AndAlso
           value.IsKeyword Then Return value
        Return Nothing
    End Function

    Private Function RuleCompletedBy(terminalName As String) As GoldParser.Rule

        ' clona la pila LALR, aplica el terminal y, si se completa una
        ' produccion, la devuelve; sin efectos sobre el parser real
        Dim state = StateAfterShift(terminalName)
        If state Is Nothing Then Return Nothing

        ' Takes the first Reduce action in the state reached after the shift, whatever its
        ' lookahead, and maps its value to a rule. It gives Nothing if the state has no reduce.
        Return Enumerable.Range(0, state.ActionCount).
               Select(Function(i) New With {i, .a = state.GetAction(i)}).
               Where(Function(a) a.a.Action = GoldParser.LalrAction.Reduce).
               Select(Function(a) Parser.ParserGrammar.RuleTable(a.a.Value)).
               FirstOrDefault()

    End Function

    Private Function Accepts(terminalName As String) As Boolean
        ' simula el shift y devuelve si el parser acepta el terminal
        Return StateAfterShift(terminalName) IsNot Nothing
    End Function

    Private Function IsColumnAliasPosition() As Boolean

        ' aplica "<identificador> ," consecutivo; si se reduce una regla
        ' Column Alias no vacia, la posicion es la de un alias de columna
        Dim states = CurrentStates()
        Dim reduced = New List(Of GoldParser.Rule)
        ' Both shifts must succeed in sequence on the same copied stack. Any reductions they
        ' trigger are collected in reduced.
        If Not Shift(states, "Identifier", reduced) OrElse Not Shift(states, ",", reduced) Then Return False
        ' Count > 0 skips the empty Column Alias production, which can reduce without an alias
        ' being present.
        Return reduced.Any(Function(r) String.Equals(r.NonTerminal.Name, "Column Alias", StringComparison.OrdinalIgnoreCase) AndAlso r.Count > 0)

    End Function

    Private Function StateAfterShift(terminalName As String) As GoldParser.LalrState

        Dim states = CurrentStates()
        ' After a successful shift, the last entry is the state the terminal moved into.
        Return If(Shift(states, terminalName), states.Last, Nothing)

    End Function

    Private Function CurrentStates() As List(Of GoldParser.LalrState)
        Return Parser.StackTokens.Select(Function(t) t.LalrState).ToList()
    End Function

    Private Function Shift(states As List(Of GoldParser.LalrState), terminalName As String, Optional reduced As List(Of GoldParser.Rule) = Nothing) As Boolean

        ' replica GoldParser.LalrEngine.ParseToken sin tokens: reduce (en la
        ' pila de estados) y acepta solo un shift; ante error falla
        Dim grammar = Parser.ParserGrammar
        ' Case-sensitive linear search by name. An unknown terminal makes the simulation fail
        ' instead of throwing.
        Dim symbol = grammar.SymbolTable.Cast(Of GoldParser.Symbol).FirstOrDefault(Function(s) s.SymbolType = GoldParser.SymbolType.Terminal AndAlso s.Name = terminalName)
        If symbol Is Nothing Then Return False

        ' Repeats reduces until a shift happens. For example, a 3-symbol rule on a 5-state stack
        ' pops down to 2 states, then the goto on its nonterminal pushes 1, giving 3.
        Do
            Dim action = states.Last.GetActionBySymbolIndex(symbol.Index)
            If action Is Nothing Then Return False
            Select Case action.Action
                Case GoldParser.LalrAction.Shift
                    states.Add(grammar.LalrStateTable(action.Value))
                    Return True
                Case GoldParser.LalrAction.Reduce
                    Dim rule = grammar.RuleTable(action.Value)
                    reduced?.Add(rule)
                    states.RemoveRange(states.Count - rule.Count, rule.Count)
                    Dim gotoAction = states.Last.GetActionBySymbolIndex(rule.NonTerminal.Index)
                    If gotoAction Is Nothing Then Return False
                    states.Add(grammar.LalrStateTable(gotoAction.Value))
                ' Accept or any other action ends the simulation as a failure, so only a real
                ' shift counts as accepted.
                Case Else
                    Return False
            End Select
        Loop

    End Function

End Class
