''' <summary>
''' Wraps SQL text so it can travel as code: it converts to and from String implicitly and forwards
''' text helpers to the string extensions of the same names. Bag carries extra string data alongside
''' the text.
''' </summary>
Public Class SqlString

  Public Property SQL As String

  Public Sub New(sql As String)
    Me.SQL = sql
  End Sub

  ''' <summary>
  ''' The &amp; forms yield a plain String and read .SQL directly, so a Nothing SqlString operand
  ''' throws.
  ''' </summary>
  Public Shared Operator &(p1 As SqlString, p2 As SqlString) As String
    Return p1.SQL & p2.SQL
  End Operator

  Public Shared Operator &(p1 As SqlString, p2 As String) As String
    Return p1.SQL & p2
  End Operator

  Public Shared Operator &(p1 As String, p2 As SqlString) As String
    Return p1 & p2.SQL
  End Operator

  Public Shared Operator +(p1 As SqlString, p2 As SqlString) As SqlString
    ' + treats a Nothing operand as empty, so Nothing + "A" gives a new SqlString holding "A".
    Return New SqlString(p1?.SQL & p2?.SQL)
  End Operator

  Public Shared Widening Operator CType(p1 As String) As SqlString
    Return New SqlString(p1)
  End Operator

  Public Shared Widening Operator CType(p1 As SqlString) As String
    ' A Nothing SqlString converts to a Nothing String.
    Return p1?.SQL
  End Operator

  Public ReadOnly Property Md5Hash As String
    Get
      Return SQL.MD5
    End Get
  End Property

  Public ReadOnly Property Tabulado As String
    Get
      Return SQL.Tabulado
    End Get
  End Property

  Public ReadOnly Property EnUnaLinea As String
    Get
      Return SQL.EnUnaLinea
    End Get
  End Property

  Public ReadOnly Property TrimCrLf As String
    Get
      Return SQL.TrimCrLf
    End Get
  End Property

  Public ReadOnly Property TabuladoTalCual As String
    Get
      Return SQL.TabuladoTalCual
    End Get
  End Property

  Public ReadOnly Property Trim As String
    Get
      Return SQL.Trim
    End Get
  End Property

  Public ReadOnly Property ToExpression As IExpression
    Get
      Return SQL.ToExpression(Nothing)
    End Get
  End Property

  Public ReadOnly Property Lineas As IEnumerable(Of String)
    Get
      Return SQL.Lineas
    End Get
  End Property

  Public Overrides Function ToString() As String
    Return SQL
  End Function

  Friend Function Parse(Of T)() As T
    ' Parses the text as a single sentence and casts the result to T; casting through Object
    ' defers the type check to run time.
    Return CType(CObj(SQL.ParseSingleSentence), T)
  End Function

  Public Property Bag As StringDictionary(Of String)

End Class
