' Splits the sources into tokens on demand. Each NextToken call skips comments and white-space
' matches, tries every pattern and then the literal names at the current position, and returns the
' winner with its file, line and column. Position, Line and Column belong to the current source
' and restart at each new one. Once the last source is used up, the end symbol is returned, and it
' is returned again on every later call.
Imports System.IO

Namespace GoldParser

    ''' <summary>
    ''' Longest-match scanner over the grammar's terminals, one source after another (a script, or the
    ''' files of a multi-file parse). On equal length a literal terminal wins over a pattern, and among
    ''' patterns the lower symbol index wins. White space, '--' line comments and '/* */' blocks are skipped.
    ''' </summary>
    Friend Class Lexer

        Private ReadOnly Grammar As Grammar
        Private ReadOnly Sources As List(Of (Text As String, File As FileInfo))
        Private ReadOnly Literals As List(Of Symbol)
        Private ReadOnly EndSymbol, ErrorSymbol As Symbol
        Private SourceIndex, Position, Line, Column As Integer

        Public Sub New(grammar As Grammar, sources As List(Of (Text As String, File As FileInfo)))
            Me.Grammar = grammar
            Me.Sources = sources
            ' Literals are the terminals that have no pattern, longest name first, so the first
            ' one that matches is the longest matching literal.
            Literals = grammar.SymbolTable.Where(Function(s) s.SymbolType = SymbolType.Terminal AndAlso Not grammar.Patterns.ContainsKey(s)).
                                           OrderByDescending(Function(s) s.Name.Length).ToList
            EndSymbol = grammar.SymbolTable.First(Function(s) s.SymbolType = SymbolType.End)
            ErrorSymbol = grammar.SymbolTable.First(Function(s) s.SymbolType = SymbolType.Error)
            Line = 1 : Column = 1
        End Sub

        ''' <summary>Set when the last token ran into an unclosed block comment.</summary>
        Public Property CommentError As Boolean

        Public Function NextToken() As Token
            Do
                ' When there are no sources at all, the end token has no file.
                If SourceIndex >= Sources.Count Then Return MakeToken(EndSymbol, String.Empty, If(Sources.Count = 0, Nothing, Sources.Last.File))
                Dim text = Sources(SourceIndex).Text
                If Position >= text.Length Then
                    If SourceIndex + 1 >= Sources.Count Then Return MakeToken(EndSymbol, String.Empty, Sources(SourceIndex).File)
                    ' Moving to the next source resets the place, so line numbers count within
                    ' each file.
                    SourceIndex += 1 : Position = 0 : Line = 1 : Column = 1
                    Continue Do
                End If
                Dim file = Sources(SourceIndex).File
                ' A '--' comment runs up to, but not including, the line feed, which the next pass
                ' reads as ordinary text.
                If String.CompareOrdinal(text, Position, "--", 0, 2) = 0 Then
                    Dim e = text.IndexOf(vbLf, Position)
                    Advance(text, If(e < 0, text.Length, e) - Position)
                    Continue Do
                End If
                If String.CompareOrdinal(text, Position, "/*", 0, 2) = 0 Then
                    Dim e = text.IndexOf("*/", Position + 2, StringComparison.Ordinal)
                    If e < 0 Then
                        CommentError = True
                        Return MakeToken(ErrorSymbol, text.Substring(Position, 2), file)
                    End If
                    Advance(text, e + 2 - Position)
                    Continue Do
                End If
                Dim best As Symbol = Nothing, bestLength = 0, isNoise = False
                For Each kv In Grammar.Patterns
                    Dim m = kv.Value.Match(text, Position)
                    ' AndAlso binds tighter than OrElse. A pattern wins when it is longer than the
                    ' best so far, or when it is equally long, non-empty and has a lower symbol
                    ' index than the current best.
                    If m.Success AndAlso m.Length > bestLength OrElse m.Success AndAlso m.Length = bestLength AndAlso m.Length > 0 AndAlso best IsNot Nothing AndAlso kv.Key.Index < best.Index Then
                        best = kv.Key : bestLength = m.Length
                    End If
                Next
                For Each s In Literals
                    ' A literal only needs to equal bestLength, so on a tie it replaces the
                    ' pattern. The compare ignores case, so a literal matches in any letter case.
                    If s.Name.Length >= bestLength AndAlso s.Name.Length <= text.Length - Position AndAlso
                       String.Compare(text, Position, s.Name, 0, s.Name.Length, StringComparison.OrdinalIgnoreCase) = 0 Then
                        best = s : bestLength = s.Name.Length
                        Exit For
                    End If
                Next
                ' When there is no non-empty match, a one-character error token is returned and
                ' the position stays where it is.
                If best Is Nothing OrElse bestLength = 0 Then Return MakeToken(ErrorSymbol, text.Substring(Position, 1), file)
                If best.SymbolType = SymbolType.Whitespace Then
                    Advance(text, bestLength)
                    Continue Do
                End If
                ' The token is made before Advance, so its line and column are where it starts.
                Dim token = MakeToken(best, text.Substring(Position, bestLength), file)
                Advance(text, bestLength)
                Return token
            Loop
        End Function

        Private Function MakeToken(symbol As Symbol, data As String, file As FileInfo) As Token
            Return New Token(symbol, data) With {.Location = New Location(file, Line), .Column = Column}
        End Function

        ''' <summary>
        ''' Counts the line feeds in the consumed text: each one starts a new line at column 1, and
        ''' any other character, a carriage return included, adds one column.
        ''' </summary>
        Private Sub Advance(text As String, length As Integer)
            For i = Position To Position + length - 1
                If text(i) = vbLf Then
                    Line += 1 : Column = 1
                Else
                    Column += 1
                End If
            Next
            Position += length
        End Sub

    End Class

End Namespace
