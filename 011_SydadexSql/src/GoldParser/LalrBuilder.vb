' Builds the parse tables in four passes that Build runs in a fixed order: nullability and FIRST
' sets, the LR(0) state graph keyed by sorted kernel items, lookahead propagation over that graph,
' and then the action rows written into the grammar's state table. Rules are copied into index
' arrays, plus one extra augmented rule whose right side is the start symbol. An item is packed as
' rule*64+dot, and every terminal set is a bit array of Words 64-bit words indexed by symbol
' index. States, their gotos and their kernel lookaheads are kept in parallel lists indexed by
' state number.
Namespace GoldParser

    ''' <summary>
    ''' Builds the LALR(1) state table of a grammar: LR(0) states, then lookaheads propagated until
    ''' nothing changes. A shift-reduce conflict keeps the shift and a reduce-reduce conflict keeps the
    ''' rule of lower index; both are listed in Grammar.Conflicts.
    ''' </summary>
    Friend Class LalrBuilder

        Private ReadOnly G As Grammar
        ''' <summary>
        ''' Right side of each rule as symbol indices, indexed by rule; the last entry is the
        ''' augmented rule.
        ''' </summary>
        Private ReadOnly Rhs As New List(Of Integer())
        ''' <summary>
        ''' Left-side symbol index per rule. The augmented rule has -1, which is never used as a
        ''' symbol because ComputeFirst and the RulesOf loop both stop before that rule.
        ''' </summary>
        Private ReadOnly Lhs As New List(Of Integer)
        ''' <summary>
        ''' Rules grouped by left-side symbol, used by both closures to expand the nonterminal after
        ''' a dot.
        ''' </summary>
        Private ReadOnly RulesOf As New Dictionary(Of Integer, List(Of Integer))
        ''' <summary>
        ''' Number of 64-bit words in each terminal set: 70 symbols give (70+63)\64 = 2.
        ''' </summary>
        Private ReadOnly Words As Integer
        Private Nullable() As Boolean
        Private First()() As ULong
        ''' <summary>
        ''' Sorted kernel items of each state, with the list index as the state number. KernelIds
        ''' maps the comma-joined kernel back to that number, so identical kernels become one state.
        ''' </summary>
        Private ReadOnly Kernels As New List(Of Integer())
        Private ReadOnly KernelIds As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' For each state, a map from symbol index to target state, for terminals and nonterminals
        ''' alike.
        ''' </summary>
        Private ReadOnly Gotos As New List(Of Dictionary(Of Integer, Integer))
        ''' <summary>
        ''' For each state, the lookahead set of each kernel item. Only kernel items are stored
        ''' here; Closure1 recomputes the closure items from them.
        ''' </summary>
        Private ReadOnly Lookaheads As New List(Of Dictionary(Of Integer, ULong()))
        Private ReadOnly AugmentedRule As Integer
        Private ReadOnly EofIndex As Integer

        Private Sub New(g As Grammar)
            Me.G = g
            For Each r In g.RuleTable
                Rhs.Add(r.Symbols.Select(Function(s) s.Index).ToArray)
                Lhs.Add(r.NonTerminal.Index)
            Next
            ' The augmented rule takes the next free index, so it sorts after every grammar rule
            ' when rules.First picks the lowest index.
            AugmentedRule = Rhs.Count
            Rhs.Add({g.StartSymbol.Index})
            Lhs.Add(-1)
            For i = 0 To AugmentedRule - 1
                If Not RulesOf.ContainsKey(Lhs(i)) Then RulesOf(Lhs(i)) = New List(Of Integer)
                RulesOf(Lhs(i)).Add(i)
            Next
            Words = (g.SymbolTable.Count + 63) \ 64
            ' The grammar must contain an End symbol, because First throws when nothing matches.
            EofIndex = g.SymbolTable.First(Function(s) s.SymbolType = SymbolType.End).Index
        End Sub

        Friend Shared Sub Build(g As Grammar)
            Dim b As New LalrBuilder(g)
            ' The calls must run in this order. Propagation reads the FIRST and nullable tables
            ' and writes into lookahead slots that AddState created, and MakeActions reads the
            ' finished lookaheads.
            b.ComputeFirst()
            b.BuildLr0()
            b.PropagateLookaheads()
            b.MakeActions()
        End Sub

        ''' <summary>
        ''' Packs the dot into the low six bits: rule 3 with dot 2 gives 194, and 194 \ 64 = 3, 194
        ''' Mod 64 = 2. Items stay distinct only while a right side holds at most 63 symbols.
        ''' </summary>
        Private Shared Function Item(rule As Integer, dot As Integer) As Integer
            Return rule * 64 + dot
        End Function

        ''' <summary>
        ''' Everything except a nonterminal counts as a terminal here, the end and error symbols
        ''' included, so each such symbol is its own FIRST.
        ''' </summary>
        Private Function IsTerminal(symbol As Integer) As Boolean
            Return G.SymbolTable(symbol).SymbolType <> SymbolType.NonTerminal
        End Function

        ''' <summary>
        ''' ORs source into target word by word and reports whether any new bit appeared; that
        ''' result drives every fixed-point loop here. Both arrays are expected to hold Words
        ''' entries.
        ''' </summary>
        Private Shared Function Union(target() As ULong, source() As ULong) As Boolean
            Dim changed = False
            For i = 0 To target.Length - 1
                Dim v = target(i) Or source(i)
                If v <> target(i) Then target(i) = v : changed = True
            Next
            Return changed
        End Function

        ''' <summary>
        ''' Fixed point: each rule adds the FIRST of its right-side symbols to the FIRST of its left
        ''' side, up to and including the first non-nullable symbol. When every symbol is nullable,
        ''' or the right side is empty, the left side is marked nullable. Passes repeat until one
        ''' changes nothing, and terminals never become nullable because only left sides are marked.
        ''' </summary>
        Private Sub ComputeFirst()
            Dim n = G.SymbolTable.Count
            ReDim Nullable(n - 1)
            ReDim First(n - 1)
            For i = 0 To n - 1
                First(i) = New ULong(Words - 1) {}
                ' A terminal's set holds only its own bit: symbol 69 sets word 69 \ 64 = 1 and bit
                ' 69 Mod 64 = 5.
                If IsTerminal(i) Then First(i)(i \ 64) = 1UL << (i Mod 64)
            Next
            Dim changed = True
            Do While changed
                changed = False
                For r = 0 To AugmentedRule - 1
                    Dim a = Lhs(r)
                    Dim allNullable = True
                    For Each s In Rhs(r)
                        If Union(First(a), First(s)) Then changed = True
                        If Not Nullable(s) Then allNullable = False : Exit For
                    Next
                    If allNullable AndAlso Not Nullable(a) Then Nullable(a) = True : changed = True
                Next
            Loop
        End Sub

        ''' <summary>FIRST of the rule's symbols after position dot, and whether they can all be empty.</summary>
        Private Function FirstOfRest(rule As Integer, dot As Integer, ByRef restNullable As Boolean) As ULong()
            Dim result = New ULong(Words - 1) {}
            Dim symbols = Rhs(rule)
            For i = dot To symbols.Length - 1
                Union(result, First(symbols(i)))
                If Not Nullable(symbols(i)) Then restNullable = False : Return result
            Next
            ' Reached when every remaining symbol is nullable or none remain, so the caller also
            ' adds the parent item's own lookaheads.
            restNullable = True
            Return result
        End Function

        ''' <summary>
        ''' Plain LR(0) closure. The items list acts as a work queue that grows while it is being
        ''' scanned, and seen keeps each rule's start item from being added twice; kernel items come
        ''' first in the result.
        ''' </summary>
        Private Function Closure0(kernel() As Integer) As List(Of Integer)
            Dim items As New List(Of Integer)(kernel)
            Dim seen As New HashSet(Of Integer)(kernel)
            Dim i = 0
            Do While i < items.Count
                Dim rule = items(i) \ 64, dot = items(i) Mod 64
                If dot < Rhs(rule).Length AndAlso Not IsTerminal(Rhs(rule)(dot)) Then
                    Dim rules As List(Of Integer) = Nothing
                    If RulesOf.TryGetValue(Rhs(rule)(dot), rules) Then
                        For Each p In rules
                            If seen.Add(Item(p, 0)) Then items.Add(Item(p, 0))
                        Next
                    End If
                End If
                i += 1
            Loop
            Return items
        End Function

        ''' <summary>
        ''' Sorting makes the kernel canonical, so the same item set reached along different paths
        ''' maps to one state; this is what merges LR(1) states into LALR states. The caller's array
        ''' is sorted in place. A new state gets an empty goto map and an empty lookahead set for
        ''' each kernel item.
        ''' </summary>
        Private Function AddState(kernel() As Integer) As Integer
            Array.Sort(kernel)
            Dim key = String.Join(",", kernel)
            Dim id As Integer
            If KernelIds.TryGetValue(key, id) Then Return id
            id = Kernels.Count
            Kernels.Add(kernel)
            KernelIds.Add(key, id)
            Gotos.Add(New Dictionary(Of Integer, Integer))
            Dim la As New Dictionary(Of Integer, ULong())
            For Each k In kernel
                la(k) = New ULong(Words - 1) {}
            Next
            Lookaheads.Add(la)
            Return id
        End Function

        ''' <summary>
        ''' Breadth-first walk over the state list, which grows as AddState finds new kernels; state
        ''' 0 is the augmented item alone. For each state, closure items are grouped by the symbol
        ''' after the dot, and each group, advanced one position, becomes a kernel. The order list
        ''' keeps first-seen symbol order, so state numbers follow the closure order.
        ''' </summary>
        Private Sub BuildLr0()
            AddState({Item(AugmentedRule, 0)})
            Dim s = 0
            Do While s < Kernels.Count
                Dim bySymbol As New Dictionary(Of Integer, List(Of Integer))
                Dim order As New List(Of Integer)
                For Each it In Closure0(Kernels(s))
                    Dim rule = it \ 64, dot = it Mod 64
                    If dot < Rhs(rule).Length Then
                        Dim x = Rhs(rule)(dot)
                        If Not bySymbol.ContainsKey(x) Then bySymbol(x) = New List(Of Integer) : order.Add(x)
                        bySymbol(x).Add(Item(rule, dot + 1))
                    End If
                Next
                For Each x In order
                    Gotos(s)(x) = AddState(bySymbol(x).ToArray)
                Next
                s += 1
            Loop
        End Sub

        ''' <summary>LR(1) closure of a state's kernel under its current lookaheads.</summary>
        Private Function Closure1(state As Integer) As Dictionary(Of Integer, ULong())
            Dim items As New Dictionary(Of Integer, ULong())
            Dim work As New Stack(Of Integer)
            ' Cloning keeps the stored kernel sets from being changed while the closure grows its
            ' own copies.
            For Each k In Lookaheads(state)
                items(k.Key) = CType(k.Value.Clone, ULong())
                work.Push(k.Key)
            Next
            Do While work.Count > 0
                Dim it = work.Pop
                Dim rule = it \ 64, dot = it Mod 64
                If dot >= Rhs(rule).Length OrElse IsTerminal(Rhs(rule)(dot)) Then Continue Do
                Dim rules As List(Of Integer) = Nothing
                If Not RulesOf.TryGetValue(Rhs(rule)(dot), rules) Then Continue Do
                Dim restNullable As Boolean
                ' For an item A → α.Bβ with lookaheads L, each B rule starts with FIRST(β), plus L
                ' when β can be empty. An item whose set grows is pushed again, so its own
                ' children receive the new bits.
                Dim la = FirstOfRest(rule, dot + 1, restNullable)
                If restNullable Then Union(la, items(it))
                For Each p In rules
                    Dim target As ULong() = Nothing
                    Dim key = Item(p, 0)
                    If Not items.TryGetValue(key, target) Then
                        items(key) = CType(la.Clone, ULong())
                        work.Push(key)
                    ElseIf Union(target, la) Then
                        work.Push(key)
                    End If
                Next
            Loop
            Return items
        End Function

        ''' <summary>
        ''' Seeds the end symbol into the augmented kernel item of state 0, then repeatedly closes a
        ''' state and ORs each non-complete item's lookaheads into the advanced item of its goto
        ''' target. A target is queued again only when its set grew, and the queued set keeps a
        ''' state from sitting in the queue twice. The loop ends because sets only ever gain bits.
        ''' </summary>
        Private Sub PropagateLookaheads()
            Lookaheads(0)(Item(AugmentedRule, 0))(EofIndex \ 64) = 1UL << (EofIndex Mod 64)
            Dim queued As New HashSet(Of Integer) From {0}
            Dim work As New Queue(Of Integer)
            work.Enqueue(0)
            Do While work.Count > 0
                Dim s = work.Dequeue
                queued.Remove(s)
                For Each kv In Closure1(s)
                    Dim rule = kv.Key \ 64, dot = kv.Key Mod 64
                    If dot >= Rhs(rule).Length Then Continue For
                    ' The goto and the advanced kernel slot always exist. BuildLr0 made a goto for
                    ' every symbol after a dot in this same closure, and AddState gave the target
                    ' a slot for each of its kernel items.
                    Dim t = Gotos(s)(Rhs(rule)(dot))
                    If Union(Lookaheads(t)(Item(rule, dot + 1)), kv.Value) AndAlso queued.Add(t) Then work.Enqueue(t)
                Next
            Loop
        End Sub

        Private Function RuleText(rule As Integer) As String
            ' Text for conflict messages; the augmented rule has no entry in RuleTable.
            Return If(rule = AugmentedRule, "(start)", $"{rule} {G.RuleTable(rule)}")
        End Function

        ''' <summary>A reduction the grammar source lists under @prefer, for that lookahead or for any.</summary>
        Private Function IsPreferred(rule As Integer, lookahead As Symbol) As Boolean
            Dim terminals As HashSet(Of String) = Nothing
            ' The augmented rule is never preferred. An empty terminal set means the rule is
            ' preferred for every lookahead.
            If rule = AugmentedRule OrElse Not G.Preferred.TryGetValue(rule, terminals) Then Return False
            Return terminals.Count = 0 OrElse terminals.Contains(lookahead.Name)
        End Function

        ''' <summary>
        ''' Creates every state object first so that rows can be filled by index. Each row gets a
        ''' Shift or Goto per goto entry, then reduces from complete closure items for each
        ''' lookahead bit, with clashes resolved separately for each lookahead symbol. The
        ''' SortedDictionary writes the actions in symbol-index order.
        ''' </summary>
        Private Sub MakeActions()
            For s = 0 To Kernels.Count - 1
                G.LalrStateTable.Add(New LalrState(s))
            Next
            For s = 0 To Kernels.Count - 1
                Dim actions As New SortedDictionary(Of Integer, LRAction)
                For Each kv In Gotos(s)
                    Dim sym = G.SymbolTable(kv.Key)
                    actions(kv.Key) = New LRAction(sym, If(IsTerminal(kv.Key), LalrAction.Shift, LalrAction.Goto), kv.Value)
                Next
                Dim reduces As New SortedDictionary(Of Integer, List(Of Integer))
                For Each kv In Closure1(s)
                    Dim rule = kv.Key \ 64, dot = kv.Key Mod 64
                    If dot < Rhs(rule).Length Then Continue For
                    For t = 0 To G.SymbolTable.Count - 1
                        ' Tests bit t: for t = 69, that is word 1 with the mask 1 << 5.
                        If (kv.Value(t \ 64) And (1UL << (t Mod 64))) = 0 Then Continue For
                        If Not reduces.ContainsKey(t) Then reduces(t) = New List(Of Integer)
                        reduces(t).Add(rule)
                    Next
                Next
                For Each kv In reduces
                    Dim sym = G.SymbolTable(kv.Key)
                    ' Ascending order makes rules.First the lowest index, and the preferred list
                    ' keeps that order.
                    Dim rules = kv.Value.OrderBy(Function(r) r).ToList
                    Dim preferred = rules.Where(Function(r) IsPreferred(r, sym)).ToList
                    Dim shift As LRAction = Nothing
                    actions.TryGetValue(kv.Key, shift)
                    ' Example: with rules 4 and 9 reducing on this symbol, keep is 9 if only 9 is
                    ' preferred for it, and 4 if neither is preferred.
                    Dim keep = If(preferred.Count > 0, preferred.First, rules.First)
                    ' When no rule is preferred, the shift wins: each reduce on this symbol is
                    ' logged and the shift action stays.
                    If shift IsNot Nothing AndAlso preferred.Count = 0 Then
                        For Each r In rules
                            G.Conflicts.Add($"state {s}: shift-reduce on {sym}, shift kept over {RuleText(r)}")
                        Next
                        Continue For
                    End If
                    ' A preferred rule replaces even a shift, and that is logged as the reduction
                    ' kept over the shift.
                    If shift IsNot Nothing Then G.Conflicts.Add($"state {s}: shift-reduce on {sym}, {RuleText(keep)} kept over the shift")
                    For Each r In rules.Where(Function(x) x <> keep)
                        G.Conflicts.Add($"state {s}: reduce-reduce on {sym}, {RuleText(keep)} kept over {RuleText(r)}")
                    Next
                    ' The complete augmented item becomes Accept, with Value 0 because no rule
                    ' applies.
                    actions(kv.Key) = If(keep = AugmentedRule, New LRAction(sym, LalrAction.Accept, 0), New LRAction(sym, LalrAction.Reduce, keep))
                Next
                For Each a In actions.Values
                    G.LalrStateTable(s).Add(a)
                Next
            Next
        End Sub

    End Class

End Namespace
