' Holds one parser state's action row. A list keeps the actions in the order added, for access by
' position, and a dictionary returns the action for a symbol index. LRAction pairs a symbol with
' the action kind and its target state or rule.
Namespace GoldParser

    Friend Class LalrState

        Private ReadOnly Actions As New List(Of LRAction)
        ''' <summary>
        ''' Adding a second action for the same symbol replaces this lookup entry, while both
        ''' actions stay in the list.
        ''' </summary>
        Private ReadOnly BySymbol As New Dictionary(Of Integer, LRAction)

        Public Sub New(index As Integer)
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer

        Public ReadOnly Property ActionCount As Integer
            Get
                Return Actions.Count
            End Get
        End Property

        Public Function GetAction(i As Integer) As LRAction
            Return Actions(i)
        End Function

        ''' <summary>Nothing when the state has no action on that symbol.</summary>
        Public Function GetActionBySymbolIndex(symbolIndex As Integer) As LRAction
            Dim a As LRAction = Nothing
            BySymbol.TryGetValue(symbolIndex, a)
            Return a
        End Function

        Friend Sub Add(a As LRAction)
            Actions.Add(a)
            BySymbol(a.Symbol.Index) = a
        End Sub

    End Class

    Friend Class LRAction

        Public Sub New(symbol As Symbol, action As LalrAction, value As Integer)
            Me.Symbol = symbol
            Me.Action = action
            Me.Value = value
        End Sub

        Public ReadOnly Property Symbol As Symbol
        Public ReadOnly Property Action As LalrAction
        ''' <summary>Target state (shift, goto) or rule index (reduce).</summary>
        Public ReadOnly Property Value As Integer

    End Class

End Namespace
