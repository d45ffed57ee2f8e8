''' <summary>
''' Pairs a row-limiting argument with an optional OVER window. The constructor creates an empty
''' window when a skip is given without one, which makes the statement non-ANSI. In SQL mode a
''' non-ANSI statement renders as an empty string; otherwise the argument's text is followed by the
''' window's text when a window exists.
''' </summary>
Friend Class TopStm
    Inherits ScriptNode
    Friend ReadOnly TopArgument As TopArgument
    Friend ReadOnly Over As OverWindowClause


    Sub New(arg As TopArgument, over As OverWindowClause)
        Me.TopArgument = arg
        Me.Over = over
        If arg.Skip <> 0 And over Is Nothing Then
            Me.Over = New OverWindowClause(Nothing, Nothing, Nothing)
        End If
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql And Not Me.IsAnsiValid Then
            Return String.Empty
        ElseIf Me.Over Is Nothing Then
            Return Me.TopArgument.Code(config)
        Else
            Return $"{Me.TopArgument.Code(config)} {Me.Over.Code(config)}"
        End If


    End Function

    ''' <summary>
    ''' Only plain TOP with no skip and no window passes: TOP 10 qualifies, while SKIP 5 TOP 10 does
    ''' not, because it fails the skip test and also gains a window.
    ''' </summary>
    Function IsAnsiValid() As Boolean
        Return Me.Over Is Nothing And
                Me.TopArgument.TopType = TopType.Top And
                Me.TopArgument.Skip = 0
    End Function

End Class

Class TopArgument
    Inherits ScriptNode
    Property TopType As TopType
    Property Skip As Integer
    Property Top As Integer
    Property Duplicates As Boolean
    Property IsPercent As Boolean
    Property IsOnly As Boolean

    Friend Overrides Function Code(config As Config) As SqlString
        ' Checks run in precedence order. Duplicate types come first. Then Top = 0 means a skip
        ' alone (SKIP 5). Then percent, then LIMIT n for dialects without TOP, then TOP n, and
        ' finally SKIP s TOP t.
        If Me.TopType = Sydadex.Sql.TopType.Duplicate And Me.IsOnly Then
            Return "ONLY DUPLICATES"
        ElseIf Me.TopType = Sydadex.Sql.TopType.Duplicate Then
            Return "DUPLICATES"
        ElseIf Me.Top = 0 Then
            Return $"SKIP {Me.Skip}"
        ElseIf Me.IsPercent Then
            Return $"TOP {Me.Top} PERCENT"
        ElseIf Me.Skip = 0 And Not config.Dialect.AllowTop Then
            Return $"LIMIT {Me.Top}"
        ElseIf Me.Skip = 0 Then
            Return $"TOP {Me.Top}"
        Else
            Return $"SKIP {Me.Skip} TOP {Me.Top}"
        End If
    End Function

End Class
