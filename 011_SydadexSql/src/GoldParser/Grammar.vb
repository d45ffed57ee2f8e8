' Reads a grammar text made of sections, each opened by a line starting with "@". It builds the
' symbol table (with a lexer pattern for pattern and noise symbols), the rules, and the @prefer
' choices, then LalrBuilder.Build fills the LALR states. Rule lines are only collected during the
' pass and resolved after it, so a rule may name a symbol declared further down. Symbol and Rule
' take their index from their position in their table.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace GoldParser

    ''' <summary>
    ''' Grammar tables. The stream holds the grammar source (RenreVoGrammar.grm: symbols in table order, then
    ''' one rule a line in rule-index order); the LALR(1) tables and the lexer are built from it on load.
    ''' </summary>
    Friend Class Grammar

        Public ReadOnly Property SymbolTable As New List(Of Symbol)
        Public ReadOnly Property RuleTable As New List(Of Rule)
        Public ReadOnly Property LalrStateTable As New List(Of LalrState)
        Friend Property StartSymbol As Symbol
        ''' <summary>Conflicts met while building the tables, with how each was resolved.</summary>
        Friend ReadOnly Property Conflicts As New List(Of String)
        Friend ReadOnly Property Patterns As New Dictionary(Of Symbol, Regex)
        ''' <summary>Rules whose reduction wins a conflict (@prefer: a rule index, then the lookaheads it wins on, or none for all).</summary>
        Friend ReadOnly Property Preferred As New Dictionary(Of Integer, HashSet(Of String))

        ''' <summary>
        ''' Load must finish before Build, which reads the symbol and rule tables. Disposing the
        ''' StreamReader also closes the source stream.
        ''' </summary>
        Public Sub New(source As Stream)
            Using reader As New StreamReader(source)
                Load(reader.ReadToEnd())
            End Using
            LalrBuilder.Build(Me)
        End Sub

        Private Sub Load(text As String)
            Dim section = ""
            Dim startName As String = Nothing
            Dim byName As New Dictionary(Of String, Symbol)(StringComparer.OrdinalIgnoreCase)
            Dim pendingRules As New List(Of String)
            For Each raw In text.Split({vbLf}, StringSplitOptions.None)
                ' Splitting on LF and trimming CR accepts both LF and CRLF files. Trailing spaces
                ' and tabs are dropped too.
                Dim line = raw.TrimEnd(vbCr, " "c, vbTab)
                ' Blank lines, and lines whose first non-blank character is "!", are skipped in
                ' every section.
                If line.Trim.Length = 0 OrElse line.TrimStart.StartsWith("!") Then Continue For
                ' Leading blanks are kept here, so only an "@" in the first column opens a
                ' section. Lines in a section with an unknown name are ignored.
                If line.StartsWith("@") Then section = line.Trim : Continue For
                If line.StartsWith("""Start Symbol""") Then
                    ' Recognised in any section. For example, "Start Symbol" = <Query> gives
                    ' startName Query.
                    startName = line.Substring(line.IndexOf("="c) + 1).Trim.Trim("<"c, ">"c)
                    Continue For
                End If
                Select Case section
                    Case "@symbols"
                        ' A symbol line is a kind, a name and an optional rest. For example,
                        ' "pattern Identifier [a-z_]+" gives kind pattern, name Identifier and the
                        ' pattern text.
                        Dim m = Regex.Match(line.Trim, "^(\S+)\s+(\S+)(?:\s+(.*))?$")
                        Dim kind = m.Groups(1).Value
                        Dim s As New Symbol(SymbolTable.Count, m.Groups(2).Value, SymbolKind(kind))
                        SymbolTable.Add(s)
                        ' AndAlso binds tighter than OrElse, so a pattern symbol always gets a
                        ' regex, while a noise symbol gets one only when it has pattern text.
                        If kind = "pattern" OrElse kind = "noise" AndAlso m.Groups(3).Success Then
                            ' \G anchors the match at the start position handed to Match, so a
                            ' pattern can be tried exactly at the current input offset.
                            Patterns(s) = New Regex("\G(?:" & m.Groups(3).Value & ")", RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)
                        End If
                        ' Nonterminals are keyed with angle brackets, so a terminal and a
                        ' nonterminal with the same name do not clash. Keys ignore case, and the
                        ' first declaration wins.
                        Dim key = If(s.SymbolType = SymbolType.NonTerminal, "<" & s.Name & ">", s.Name)
                        If Not byName.ContainsKey(key) Then byName.Add(key, s)
                    Case "@rules"
                        pendingRules.Add(line.Trim)
                    Case "@prefer"
                        Dim parts = line.Trim.Split({" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
                        ' For example, "12 ')' ;" sets Preferred(12) to {")", ";"}, while "12"
                        ' alone gives an empty set. A later line with the same index replaces the
                        ' earlier one, and a non-numeric first word throws.
                        Preferred(CInt(parts(0))) = New HashSet(Of String)(parts.Skip(1), StringComparer.OrdinalIgnoreCase)
                End Select
            Next
            For Each r In pendingRules
                ' Only the first "::=" splits the line. A line without one throws
                ' IndexOutOfRangeException on parts(1).
                Dim parts = r.Split({"::="}, 2, StringSplitOptions.None)
                ' For example, "<Expr> ::= <Expr> '+' <Term>" looks up "<Expr>", then each
                ' right-hand name. An unknown name throws InvalidDataException, and an empty right
                ' side gives a rule with Count 0.
                Dim rule As New Rule(RuleTable.Count, Lookup(byName, parts(0).Trim, r))
                For Each name In parts(1).Split({" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
                    rule.Symbols.Add(Lookup(byName, name, r))
                Next
                RuleTable.Add(rule)
            Next
            ' Without a "Start Symbol" line the key becomes "<>", so this throws
            ' KeyNotFoundException unless such a nonterminal exists.
            StartSymbol = byName("<" & startName & ">")
        End Sub

        Private Shared Function Lookup(byName As Dictionary(Of String, Symbol), name As String, rule As String) As Symbol
            Dim s As Symbol = Nothing
            If Not byName.TryGetValue(name, s) Then Throw New InvalidDataException($"Unknown symbol {name} in rule {rule}")
            Return s
        End Function

        ''' <summary>
        ''' Any kind not listed, "pattern" included, becomes a plain terminal.
        ''' </summary>
        Private Shared Function SymbolKind(kind As String) As SymbolType
            Select Case kind
                Case "nonterminal" : Return SymbolType.NonTerminal
                Case "end" : Return SymbolType.End
                Case "error" : Return SymbolType.Error
                Case "noise" : Return SymbolType.Whitespace
                ' Block and line comment starts share CommentStart.
                Case "commentstart", "commentline" : Return SymbolType.CommentStart
                Case "commentend" : Return SymbolType.CommentEnd
                Case Else : Return SymbolType.Terminal
            End Select
        End Function

    End Class

    Friend Class Symbol

        Public Sub New(index As Integer, name As String, type As SymbolType)
            Me.Index = index
            Me.Name = name
            Me.SymbolType = type
        End Sub

        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Name As String
        Public ReadOnly Property SymbolType As SymbolType

        Public Overrides Function ToString() As String
            ' Gives the same text as the byName keys, so a rule's ToString reads like its source
            ' line.
            Return If(SymbolType = SymbolType.NonTerminal, "<" & Name & ">", Name)
        End Function

    End Class

    Friend Class Rule

        Public Sub New(index As Integer, nonTerminal As Symbol)
            Me.Index = index
            Me.NonTerminal = nonTerminal
        End Sub

        Public ReadOnly Property Index As Integer
        Public ReadOnly Property NonTerminal As Symbol
        Public ReadOnly Property Symbols As New List(Of Symbol)

        Public ReadOnly Property Count As Integer
            Get
                Return Symbols.Count
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return NonTerminal.ToString & " ::= " & String.Join(" ", Symbols)
        End Function

    End Class

End Namespace
