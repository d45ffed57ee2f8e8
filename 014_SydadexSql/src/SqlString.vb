''' <summary>
''' Wraps SQL text so generated code has its own type while converting implicitly to and from
''' String. The &amp; operators return plain String. The helper properties forward to String
''' extensions on SQL, so each of them needs SQL to be set.
''' </summary>
Public Class SqlString
    Property SQL As String
    Public Sub New(sql As String)
        Me.SQL = sql
    End Sub
    Public Shared Operator &(p1 As SqlString, p2 As SqlString) As String
        ' Each operand's SQL is read directly, so a Nothing SqlString operand throws.
        Return p1.SQL & p2.SQL
    End Operator
    Public Shared Operator &(p1 As SqlString, p2 As String) As String
        Return p1.SQL & p2
    End Operator
    Public Shared Operator &(p1 As String, p2 As SqlString) As String
        Return p1 & p2.SQL
    End Operator
    Public Shared Widening Operator CType(p1 As String) As SqlString
        Return New SqlString(p1)
    End Operator
    Public Shared Widening Operator CType(p1 As SqlString) As String
        ' The ?. operator makes a Nothing SqlString convert to a Nothing String instead of
        ' throwing.
        Return p1?.SQL
    End Operator
    Public ReadOnly Property Md5Hash As String
        Get
            Return Me.SQL.MD5
        End Get
    End Property
    Public ReadOnly Property Tabulado As String
        Get
            Return Me.SQL.Tabulado
        End Get
    End Property
    Public ReadOnly Property EnUnaLinea As String
        Get
            Return Me.SQL.EnUnaLinea
        End Get
    End Property
    Public ReadOnly Property TrimCrLf As String
        Get
            Return Me.SQL.TrimCrLf
        End Get
    End Property
    Public ReadOnly Property TabuladoTalCual As String
        Get
            Return Me.SQL.TabuladoTalCual
        End Get
    End Property
    Public ReadOnly Property Trim As String
        Get
            Return SQL.Trim
        End Get
    End Property
    Public ReadOnly Property ToExpression As IExpression
        Get
            Return Me.SQL.ToExpression
        End Get
    End Property
    Public ReadOnly Property Lineas As IEnumerable(Of String)
        Get
            Return Me.SQL.Lines
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return SQL
    End Function
    Friend Function Parse(Of T)() As T
        ' Parses the text as a single sentence and casts the result to T. CType throws if the
        ' parsed node is not a T.
        Return CType(Me.SQL.ParseSingleSentence(), T)
    End Function
    ''' <summary>
    ''' Bag is not set by any constructor, so it starts as Nothing.
    ''' </summary>
    Public Property Bag As StringDictionary(Of String)
End Class
