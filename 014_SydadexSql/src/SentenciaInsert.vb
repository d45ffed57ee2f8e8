' Renders an INSERT written as INSERT ... SELECT. Values becomes the SELECT list, followed by the
' FROM clause built from the source table and alias given to the constructor and by an optional
' WHERE clause.
Imports System.Text

Friend Class SentenciaInsert
    Implements ISql

    Property TargetTable As IIdentifier
    Property Campos As IEnumerable(Of String)
    Property Values As IEnumerable(Of String)
    Property ClausulasWhere As ClausulaWhere
    Property ClausulaFrom As IClausulaFrom

    Sub New(ByVal tablaDestino As IIdentifier, ByVal tablaOrigen As String, ByVal aliasOrigen As String,
            ByVal campos As IEnumerable(Of String),
            ByVal values As IEnumerable(Of String))
        Me.TargetTable = tablaDestino
        Me.Campos = campos
        Me.Values = values
        Me.ClausulaFrom = New ClausulaFrom(tablaOrigen, aliasOrigen)
    End Sub

    Public Property Nombre As String Implements ISql.Nombre
        Get
            Return "INSERT"
        End Get
        Set(ByVal value As String)
            Throw New QueryException("Not aplicable", Nothing)
        End Set
    End Property

    Public Function SQL(ByVal config As Config) As String Implements ISql.SQL
        Dim nombreTablaDestino = TargetTable.SqlCode(config.ActualDialect)
        Dim contenido As New StringBuilder
        ' The column list is omitted when Campos is empty or holds only "*". In that case the
        ' target gets values in its own column order. Otherwise the columns are written
        ' comma-separated in parentheses after the table name.
        If Campos.Count = 0 Or (Campos.Count = 1 AndAlso Campos.Single = "*") Then
            contenido.AppendLine(StringUtils.Format("INSERT {0}", nombreTablaDestino))
        Else
            contenido.AppendLine(StringUtils.Format("INSERT {0}({1})", nombreTablaDestino, String.Join(",", Campos.EncorchetaElementosSiToca(config.ActualDialect))))
        End If
        contenido.AppendLine("SELECT")
        contenido.AppendLine(String.Join("," & vbCrLf, Values).Tabulado)
        contenido.Append(Me.ClausulaFrom.ToString)
        ' ClausulasWhere is never set by the constructor. It has to be assigned afterwards to add
        ' a WHERE clause.
        If ClausulasWhere IsNot Nothing Then
            contenido.Append(ClausulasWhere.ToString)
        End If
        ' Unlike DELETE, the result ends at the semicolon with no line break.
        Return contenido.ToString.TrimCrLf & ";"
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return False
    End Function
End Class
