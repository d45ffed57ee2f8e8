' Builds an INSERT INTO ... SELECT statement. The target name is rendered for the config's
' dialect, an optional column list follows, the values become the select list, and then come the
' FROM built from the source table and alias given at construction and a WHERE assigned after
' construction. The result ends in a semicolon with no trailing line break.
Imports System.Runtime.CompilerServices
Imports System.Text

Friend Class SentenciaInsert
    Implements ISql

    ''' <summary>
    ''' Database.Schema.Table
    ''' </summary>
    ''' <returns></returns>
    Public Property TargetTable As IIdentifier

    Public Property Campos As IEnumerable(Of String)

    Public Property Values As IEnumerable(Of String)

    Public Property ClausulasWhere As ClausulaWhere

    Public Property ClausulaFrom As IClausulaFrom


    Public Sub New(tablaDestino As IIdentifier, tablaOrigen As String, aliasOrigen As String, campos As IEnumerable(Of String), values As IEnumerable(Of String))
        Me.TargetTable = tablaDestino
        Me.Campos = campos
        Me.Values = values
        ' Only this constructor sets ClausulaFrom; ClausulasWhere stays Nothing until a caller
        ' assigns it, and then SQL skips it.
        Me.ClausulaFrom = New ClausulaFrom(tablaOrigen, aliasOrigen)
    End Sub

    Public Property Nombre() As String Implements ISql.Nombre
        Get
            Return "INSERT"
        End Get
        Set(value As String)
            Throw New QueryException("Not aplicable", Nothing)
        End Set
    End Property

    Public Function SQL(config As Config) As String Implements ISql.SQL
        Dim tabla = TargetTable.SqlCode(config.ActualDialect)


        Dim sb As New StringBuilder
        ' An empty field list or a lone "*" drops the column list, so the selected values must
        ' match the target's columns by position. INTO is written because ANSI dialects require it.
        If Campos.Count = 0 Or (Campos.Count = 1 AndAlso Campos.Single = "*") Then
            sb.AppendLine(StringUtils.Format("INSERT INTO {0}", tabla))
        Else
            ' Columns pass through EncorchetaElementosSiToca for the dialect and are joined by a
            ' bare comma, so fields a and b give INSERT INTO t(a,b) before any dialect quoting.
            sb.AppendLine(StringUtils.Format("INSERT INTO {0}({1})", tabla, String.Join(",", Campos.EncorchetaElementosSiToca(config.ActualDialect))))
        End If
        sb.AppendLine("SELECT")
        ' Values are written one per line, separated by comma and line break, in the same order as
        ' Campos.
        sb.AppendLine(String.Join("," & vbCrLf, Values).Tabulado)
        sb.Append(Me.ClausulaFrom.ToString)
        If ClausulasWhere IsNot Nothing Then sb.Append(ClausulasWhere.ToString)

        ' Trailing line breaks are trimmed before the semicolon so it ends the last clause's line.
        Return sb.ToString.TrimCrLf & ";"
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return False
    End Function
End Class
