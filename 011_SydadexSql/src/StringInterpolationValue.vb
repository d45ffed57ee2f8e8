'Sin la sintaxis [literal|$nn]
Class StringInterpolationValue
    Inherits ExpressionValue


    Friend Text As String
    ''' <summary>
    ''' These are the parsed pieces in source order. Literal runs alternate with embedded
    ''' expressions, and the literal ones are also kept in StringExpressions.
    ''' </summary>
    Private ReadOnly Expressions As IEnumerable(Of Expression)
    Private ReadOnly StringExpressions As New List(Of Expression)

    Sub New(v As String)
        Text = v
        ' ToList runs the parser once at construction, which also fills StringExpressions.
        ' Changing Text later does not reparse.
        Expressions = GetExpressions().ToList
        For Each e In Expressions
            ' Each piece gets this value as its Padre.
            e.Padre = Me
        Next
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        ' A lone piece is printed as it is, without concat or quoting.
        If Expressions.Count = 1 Then Return Expressions.Single.Code(config)
        If config.IsSql Then
            Dim cs = Expressions.Select(Function(e) e.Code(config))
            Return $"concat({String.Join(Of SqlString)(",", cs)})"
        Else
            Dim sb As New System.Text.StringBuilder()
            Dim esRenreVo = False
            For Each e In Expressions
                ' Embedded expressions go back inside braces. Literal pieces are evaluated back to
                ' their text.
                If Not StringExpressions.Contains(e) Then
                    sb.Append("{" & e.Code(config) & "}")
                    esRenreVo = True
                Else
                    Dim literal = e.Evaluate(config.Dictionary, Nothing, Nothing)
                    sb.Append(literal.ToString)
                End If
            Next
            Dim r = StringSerializer.EntreComilla(sb.ToString)
            ' The "$" prefix appears only when at least one embedded expression was written, so
            ' pure literals print as an ordinary quoted string.
            If esRenreVo Then
                Return "$" & r
            Else
                Return r
            End If
        End If
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return Expressions
    End Function

    Public Overrides Function Value() As Object
        Return CodeRenreVo().ToExpression
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        Dim sb As New System.Text.StringBuilder()
        For Each e In Expressions
            Dim literal = e.Evaluate(config)
            ' An undefined piece stops the concatenation and becomes the whole result.
            If literal Is Undefined.Value Then Return literal
            sb.Append(literal.ToString)
        Next
        Return sb.ToString
    End Function

    Private Iterator Function GetExpressions() As IEnumerable(Of Expression)
        Dim esCodeRenreVo = False
        Dim t = ""
        Dim t1 = Text
        For i As Integer = 0 To t1.Length - 1
            Dim c As Char = t1.Chars(i)
            ' Outside braces, a "{" ends the literal run being collected and switches to
            ' collecting an expression. A "}" outside braces is kept as a literal character.
            If c = "{"c And Not esCodeRenreVo Then
                'Abre llave sin coderenrevo
                If t = String.Empty Then
                Else
                    StringExpressions.Add(t.CronoSerialize.ToExpression)
                    Yield (StringExpressions.Last())
                End If
                t = String.Empty
                esCodeRenreVo = True
            ElseIf c = "}"c And esCodeRenreVo Then
                'Cierra llave con coderenrevo
                If t = String.Empty Then
                Else
                    ' Text between braces is parsed as an expression, and a "{" inside it is kept
                    ' as text. For example, "a{x}b" yields literal "a", expression x and literal
                    ' "b".
                    Yield t.ToExpression
                End If
                t = String.Empty
                esCodeRenreVo = False
            Else
                t &= c
            End If
        Next
        ' An opened brace that never closes raises an error instead of treating the rest as a
        ' literal.
        If esCodeRenreVo Then Throw New CronoException("Revise las aperturas y cierres de la cadena $.")
        If t = String.Empty Then
        Else
            StringExpressions.Add(t.CronoSerialize.ToExpression)
            Yield StringExpressions.Last()
        End If
    End Function
End Class
