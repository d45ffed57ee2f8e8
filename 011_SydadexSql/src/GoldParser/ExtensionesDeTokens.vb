Imports System.Runtime.CompilerServices

Namespace GoldParser

    ''' <summary>
    ''' Reading the symbols of a reduction: a nonterminal gives the object its own reduction built (its
    ''' Tag), a terminal gives the text read.
    ''' </summary>
    Friend Module ExtensionesDeTokens

        Private Function Value(token As Token) As Object
            If token Is Nothing Then Return Nothing
            Return If(token.Reduction IsNot Nothing, token.Reduction.Tag, token.Data)
        End Function

        Private Function Values(tokens As IEnumerable(Of Token)) As IEnumerable(Of Object)
            Return tokens.Select(AddressOf Value)
        End Function

        ''' <summary>
        ''' The objects of type T: those built by the nonterminals, or, when none is, the texts of the
        ''' terminals (a keyword's text is a String too, so it must not hide a String a rule built).
        ''' </summary>
        Private Function Typed(Of T)(tokens As IEnumerable(Of Token)) As IEnumerable(Of T)
            Dim built = tokens.Where(Function(tk) tk.Reduction IsNot Nothing).Select(AddressOf Value).OfType(Of T).ToList
            If built.Count > 0 Then Return built
            Return Values(tokens).OfType(Of T)
        End Function

        Private Function Cast(Of T)(o As Object) As T
            If o Is Nothing Then Return Nothing
            Return CType(o, T)
        End Function

        <Extension> Public Function Item(tokens As IEnumerable(Of Token), index As Integer) As Object
            Return Value(tokens.ElementAtOrDefault(index))
        End Function

        <Extension> Public Function Item(Of T)(tokens As IEnumerable(Of Token), index As Integer) As T
            Return Cast(Of T)(Value(tokens.ElementAtOrDefault(index)))
        End Function

        ''' <summary>The only token's object; with several tokens, the only object built by a nonterminal.</summary>
        <Extension> Public Function SingleItem(tokens As IEnumerable(Of Token)) As Object
            If tokens.Count = 1 Then Return Value(tokens.First)
            Return tokens.Where(Function(t) t.Reduction IsNot Nothing).Select(AddressOf Value).Single
        End Function

        <Extension> Public Function SingleItem(Of T)(tokens As IEnumerable(Of Token)) As T
            Return Typed(Of T)(tokens).Single
        End Function

        ''' <summary>The first object of type T among the tokens, or Nothing.</summary>
        <Extension> Public Function GetItem(Of T)(tokens As IEnumerable(Of Token)) As T
            Return Typed(Of T)(tokens).FirstOrDefault
        End Function

        <Extension> Public Function FirstItem(tokens As IEnumerable(Of Token)) As Object
            Return Value(tokens.First)
        End Function

        <Extension> Public Function FirstItem(Of T)(tokens As IEnumerable(Of Token)) As T
            Return Typed(Of T)(tokens).FirstOrDefault
        End Function

        <Extension> Public Function LastItem(tokens As IEnumerable(Of Token)) As Object
            Return Value(tokens.Last)
        End Function

        <Extension> Public Function LastItem(Of T)(tokens As IEnumerable(Of Token)) As T
            Return Typed(Of T)(tokens).LastOrDefault
        End Function

        <Extension> Public Function GetString(tokens As IEnumerable(Of Token), index As Integer) As String
            Return CStr(Value(tokens.ElementAtOrDefault(index)))
        End Function

        <Extension> Public Function GetInteger(tokens As IEnumerable(Of Token), index As Integer) As Integer
            Return CInt(Value(tokens.ElementAtOrDefault(index)))
        End Function

        ''' <summary>The object of a one-token reduction: the terminal's text or the nonterminal's object.</summary>
        <Extension> Public Function Data(tokens As IEnumerable(Of Token)) As Object
            Return Value(tokens.Single)
        End Function

        <Extension> Public Function Data(Of T)(tokens As IEnumerable(Of Token)) As T
            Return Cast(Of T)(Value(tokens.Single))
        End Function

        ''' <summary>The text of the first terminal.</summary>
        <Extension> Public Function FirstData(Of T)(tokens As IEnumerable(Of Token)) As T
            Return Cast(Of T)(tokens.First(Function(tk) tk.Reduction Is Nothing).Data)
        End Function

        ''' <summary>The texts of all the terminals, joined by spaces.</summary>
        <Extension> Public Function AllData(tokens As IEnumerable(Of Token)) As String
            Return String.Join(" ", tokens.Where(Function(t) t.Reduction Is Nothing).Select(Function(t) CStr(t.Data)))
        End Function

    End Module

End Namespace
