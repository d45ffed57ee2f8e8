''' <summary>
''' Generates the integers from Minimo to Maximo in one column named num. Ranges under 20 become a
''' UNION ALL of single SELECTs. Wider ranges cross-join one derived table of digits per decimal
''' place, sum the weighted digits, and filter with WHERE. Non-SQL targets get the INTEGERS BETWEEN
''' form back.
''' </summary>
Friend Class SelectIntegers
    Inherits ScriptNode
    Implements CustomSelect

    Private _Columns As ColumnsClause
    Public Property Columns As ColumnsClause Implements CustomSelect.Columns
        Get
            Return _Columns
        End Get
        Set(value As ColumnsClause)
            _Columns = value
        End Set
    End Property

    ReadOnly Minimo As Integer
    ReadOnly Maximo As Integer
    ReadOnly Rango As Integer
    Private [alias] As String = "num"
    Private ReadOnly Modo As Modos

    Dim withTable As String = "_unidades"
    Dim withTableColumn As String = "n"
    Dim Base As Integer = 10


    Enum Modos
        FuerzaBruta
        Normal
    End Enum

    Sub New(minimo As Integer, maximo As Integer)
        ' The bounds are ordered, so INTEGERS BETWEEN 9 AND 3 yields 3 to 9.
        Me.Minimo = Math.Min(minimo, maximo)
        Me.Maximo = Math.Max(minimo, maximo)
        Me.Rango = Me.Maximo - Me.Minimo
        ' A Rango of exactly 20 already uses the digit method.
        If Me.Rango < 20 Then
            Me.Modo = Modos.FuerzaBruta
        Else
            Me.Modo = Modos.Normal
        End If
        Columns = New ColumnsClause({New Column(Me.[alias])})
    End Sub

    Private Function NumDigitos() As Integer
        Dim i = 0
        ' This is the smallest i with 10^i greater than Rango. For example, Rango 245 gives 3,
        ' because 100 <= 245 < 1000.
        While Base ^ i <= Rango
            i += 1
        End While
        Return i
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql = False Then
            Return $"INTEGERS BETWEEN {Minimo} AND {Maximo}"
        End If

        If Me.Modo = Modos.FuerzaBruta Then
            Return String.Join(vbCrLf & "UNION ALL ", SelectsFuerzaBruta(Minimo, Maximo, [alias]))
        End If

        ' For 5 to 250, the expression is 5+u1.n+u2.n*10+u3.n*100.
        Dim filas = Enumerable.Range(1, NumDigitos).Select(Function(i) $"u{i}.{withTableColumn}{If(i = 1, "", "*" & Base ^ (i - 1))}").ToList
        Dim expresion = String.Join("+", filas)
        If Minimo <> 0 Then
            expresion = String.Format("{0}+{1}", Minimo.ToString, expresion)
        End If

        Dim tablas = Enumerable.Range(0, NumDigitos).Select(Function(i) $"{withTable} u{i}").ToList
        Dim sb As New Text.StringBuilder
        sb.AppendLine($"SELECT {expresion} {[alias]}")
        sb.AppendLine("FROM")
        For i = 1 To NumDigitos() - 1
            sb.AppendLine($"({String.Join(" UNION ALL ", SelectsFuerzaBruta(0, Base - 1, withTableColumn))}) u{i},".Tabulado)
        Next

        ' The top place only needs digits up to floor(245/100) = 2, giving a maximum of 5+299 =
        ' 304. The WHERE clause then removes values above 250.
        Dim max As Integer = CInt(Math.Floor(Rango / (Base ^ (NumDigitos() - 1))))

        sb.AppendLine($"({String.Join(" UNION ALL ", SelectsFuerzaBruta(0, max, withTableColumn))}) u{NumDigitos()}".Tabulado)
        sb.AppendLine($"WHERE {expresion} BETWEEN {Minimo} AND {Maximo}")
        Return sb.ToString

    End Function

    Private Iterator Function SelectsFuerzaBruta(minimo As Integer, maximo As Integer, nombreAlias As String) As IEnumerable(Of String)
        ' Only the first SELECT carries the alias, because UNION ALL takes its column names from
        ' the first branch.
        Yield $"SELECT {minimo} {nombreAlias}"
        For i = minimo + 1 To maximo
            Yield $"SELECT {i}"
        Next
    End Function

End Class
