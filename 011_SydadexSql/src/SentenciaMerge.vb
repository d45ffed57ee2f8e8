' Builds a MERGE statement. SentenciaMerge writes the target and the source with optional aliases
' and an ON condition over the key columns, then appends the text of up to three branch clauses in
' a fixed order: matched, not matched, and not matched by source. Each branch class renders itself
' through ToString, and ClausulaSet supplies the SET list for the update form of the matched and
' by-source branches. An AdvancedEtlOption turns the matched branch into a conditional DELETE and,
' when IsDelete is set, adds the negated condition to the not-matched INSERT.
Imports System.Text

Friend Class SentenciaMerge
    Implements ISql

    Public Property NombreTablaTarget As String

    Public Property AliasTablaTarget As String

    Public Property TablaSource As String

    Public Property NombreAliasSource As String

    ''' <summary>
    ''' Key columns used only to build the ON condition; the inserted or updated columns come from
    ''' the branch clauses.
    ''' </summary>
    Public Property Campos As IEnumerable(Of String)

    Public Property ClausulaWhenMatched As ClausulaWhenMatched

    Public Property ClausulaWhenNotMatched As ClausulaWhenNotMatched

    Public Property ClausulaWhenNotMatchedBySource As ClausulaWhenNotMatchedBySource

    Public Sub New(tablaDestino As String, aliasDestino As String, tablaOrigen As String, aliasOrigen As String, campos As IEnumerable(Of String))
        Me.NombreTablaTarget = tablaDestino
        Me.AliasTablaTarget = aliasDestino
        Me.TablaSource = tablaOrigen
        Me.NombreAliasSource = aliasOrigen
        Me.Campos = campos
    End Sub

    Public Property Nombre() As String Implements ISql.Nombre
        Get
            Return "MERGE"
        End Get
        Set(value As String)
            Throw New QueryException("Not aplicable", Nothing)
        End Set
    End Property

    Public Function SQL(config As Config) As String Implements ISql.SQL
        ' An empty key list would leave ON with no condition, so it is rejected before any text is
        ' built.
        If Campos.Count = 0 Then Throw New CronoException("Es necesario indicar los campos clave del MERGE.")
        Dim aliasorigenEncorchetado = NombreAliasSource.EncorchetaSiToca
        Dim tablaSourceConAlias As String
        ' When the alias differs from the table name the source is written as name AS alias; when
        ' they are equal only the bracketed alias is written.
        If Not TablaSource = NombreAliasSource Then
            tablaSourceConAlias = StringUtils.Format("{0} AS {1}", TablaSource, aliasorigenEncorchetado)
        Else
            tablaSourceConAlias = aliasorigenEncorchetado
        End If

        Dim tablaTargetConAlias As String
        ' The target is handled the same way, but when alias and name are equal the name is
        ' written without EncorchetaSiToca.
        If Not NombreTablaTarget = AliasTablaTarget Then
            tablaTargetConAlias = StringUtils.Format("{0} AS {1}", NombreTablaTarget, AliasTablaTarget.EncorchetaSiToca)
        Else
            tablaTargetConAlias = NombreTablaTarget
        End If

        Dim sb As New StringBuilder

        sb.AppendLine("MERGE " & tablaTargetConAlias)

        'LADO DERECHO
        Dim ladoDerecho = Campos.Select(Function(s) StringUtils.Format("{0}.{2}={1}.{2}", aliasorigenEncorchetado, AliasTablaTarget.EncorchetaSiToca, s.EncorchetaSiToca)).JoinAND
        sb.AppendLine(StringUtils.Format("USING {0} ON {1}", tablaSourceConAlias, ladoDerecho))

        ' Branches are appended only when set, each on its own line, in this order.
        If Me.ClausulaWhenMatched IsNot Nothing Then sb.AppendLine(Me.ClausulaWhenMatched.ToString)
        If ClausulaWhenNotMatched IsNot Nothing Then sb.AppendLine(Me.ClausulaWhenNotMatched.ToString)
        If Me.ClausulaWhenNotMatchedBySource IsNot Nothing Then sb.AppendLine(Me.ClausulaWhenNotMatchedBySource.ToString)

        Return sb.ToString.TrimCrLf & ";"
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return False
    End Function
End Class

''' <summary>
''' The WHEN MATCHED branch. Each constructor sets only one of ClausulaSet and AdvancedEtlOption,
''' and ToString checks the option first.
''' </summary>
Friend Class ClausulaWhenMatched
    Private ReadOnly ClausulaSet As ClausulaSet

    Private ReadOnly AdvancedEtlOption As AdvancedEtlOption

    ''' <summary>
    ''' ClausulaSet stays Nothing here, so ToString must take the DELETE path.
    ''' </summary>
    Public Sub New(advanced As AdvancedEtlOption)
        Me.AdvancedEtlOption = advanced
    End Sub

    ''' <summary>
    ''' AdvancedEtlOption stays Nothing here, so ToString writes UPDATE with this SET list.
    ''' </summary>
    Public Sub New(setItems As IEnumerable(Of String))
        ClausulaSet = New ClausulaSet(setItems)
    End Sub

    Public Property Filtros As IEnumerable(Of String) = New List(Of String)

    Public Overrides Function ToString() As String
        Dim _sb As New StringBuilder
        If AdvancedEtlOption IsNot Nothing Then
            ' Uses Append rather than AppendLine, so the DELETE form ends without a line break.
            _sb.Append($"WHEN MATCHED AND {AdvancedEtlOption.SQL.EnUnaLinea} THEN DELETE")
        Else
            If Filtros.Count = 0 Then
                _sb.AppendLine("WHEN MATCHED THEN")
            Else
                ' The width of WHEN MATCHED AND ( is 18, so continuation lines line up inside the
                ' parenthesis; filters a=1 and b=2 give a=1, then 18 spaces, then AND b=2) THEN.
                Dim _lenIndent = Len("WHEN MATCHED AND (")
                _sb.AppendLine(StringUtils.Format("WHEN MATCHED AND ({0}) THEN", (String.Join(vbCrLf + New String(" "c, _lenIndent), String.Join(vbCrLf + "AND ", Filtros).Lineas))))
            End If
            _sb.Append("UPDATE".Tabulado)
            ' Leading whitespace is trimmed so SET follows UPDATE on the same line while the rest
            ' of the SET block keeps its indent.
            _sb.Append(" " & ClausulaSet.ToString.Tabulado.TrimStart)
        End If

        Return _sb.ToString
    End Function
End Class

''' <summary>
''' The WHEN NOT MATCHED branch, which inserts ColumnNames with the matching Values.
''' </summary>
Friend Class ClausulaWhenNotMatched
    ''' <summary>
    ''' Lista de campos que se insertan si no hay match.
    ''' </summary>
    ''' <returns></returns>
    Private ColumnNames As IEnumerable(Of String)

    ''' <summary>
    ''' Lista de valores para los campos que se van a insertar.
    ''' </summary>
    ''' <returns></returns>
    Private Values As IEnumerable(Of String)

    Private ReadOnly AdvancedEtlOption As AdvancedEtlOption

    Public Sub New(etlOptions As AdvancedEtlOption, columnNames As IEnumerable(Of String), values As IEnumerable(Of String))
        Me.ColumnNames = columnNames

        Me.Values = values

        Me.AdvancedEtlOption = etlOptions
    End Sub

    Public Overrides Function ToString() As String
        Dim _sb As New StringBuilder

        ' The negated condition is added only when an option is present and IsDelete is set;
        ' otherwise the insert is unconditional.
        If AdvancedEtlOption IsNot Nothing AndAlso AdvancedEtlOption.IsDelete Then
            _sb.AppendLine($"WHEN NOT MATCHED AND NOT ({AdvancedEtlOption.SQL}) THEN".EnUnaLinea)
        Else
            _sb.AppendLine("WHEN NOT MATCHED THEN")
        End If

        ' Column names go on one line, so columns a and b give INSERT (a,b) VALUES (.
        _sb.AppendLine(StringUtils.Format("INSERT ({0}) VALUES (", String.Join(",", ColumnNames.Select(Function(s) s.EncorchetaSiToca))).Tabulado)
        ' Values get Tabulado twice, one per line, and the closing parenthesis follows the last
        ' value directly.
        _sb.Append((String.Join("," & vbCrLf, Values).Tabulado).Tabulado)
        _sb.Append(")")

        Return _sb.ToString
    End Function
End Class

''' <summary>
''' The WHEN NOT MATCHED BY SOURCE branch, which writes either DELETE or UPDATE with its SET list.
''' </summary>
Friend Class ClausulaWhenNotMatchedBySource
    Private ClausulaSet As ClausulaSet

    Public Sub New(setItems As IEnumerable(Of String), deleteDate As String)
        ClausulaSet = New ClausulaSet(setItems)
        DeletedDateColumnName = deleteDate
    End Sub

    Public Property Delete As Boolean = False

    Public Property Filtros As IEnumerable(Of String) = New List(Of String)

    Private ReadOnly DeletedDateColumnName As String

    Public Overrides Function ToString() As String
        Dim _sb As New StringBuilder
        ' Filters take priority; only without them does a non-Nothing DeletedDateColumnName add a
        ' condition limiting the branch to rows where that column IS NULL.
        If Not Filtros.IsNullOrEmpty() Then
            ' The width of WHEN NOT MATCHED BY SOURCE AND ( is 32, so each AND line of the filters
            ' lines up inside the parenthesis.
            Dim _lenIndent = Len("WHEN NOT MATCHED BY SOURCE AND (")
            _sb.AppendLine(StringUtils.Format("WHEN NOT MATCHED BY SOURCE AND ({0}) THEN", (String.Join(vbCrLf + New String(" "c, _lenIndent), String.Join(vbCrLf + "AND ", Filtros).Lineas))))
        Else
            If DeletedDateColumnName Is Nothing Then
                _sb.AppendLine("WHEN NOT MATCHED BY SOURCE THEN")
            Else
                _sb.AppendLine($"WHEN NOT MATCHED BY SOURCE AND ({DeletedDateColumnName.EncorchetaSiToca} IS NULL) THEN")
            End If
        End If

        ' With Delete set, the SET list built in the constructor is not written.
        If Delete Then
            _sb.AppendLine("DELETE".Tabulado)
        Else
            _sb.Append("UPDATE".Tabulado)
            _sb.Append(" " & Me.ClausulaSet.ToString.Tabulado.TrimStart)
        End If
        Return _sb.ToString
    End Function
End Class

#Region "Cláusulas comunes"
Friend Class ClausulaSet
    Inherits Clausula

    Public Sub New(items As IEnumerable(Of String))
        MyBase.New(items)
    End Sub

    Public Overrides Function ToString() As String
        Dim _sb As New StringBuilder
        _sb.AppendLine("SET")
        ' Each item is indented two spaces and followed by a comma and line break, so a=1 and b=2
        ' give SET, then a=1, and then b=2.
        _sb.AppendLine(String.Join("," & vbCrLf, Me.lista.ConvertAll(Function(s) "  " & s)))
        Return _sb.ToString
    End Function
End Class
#End Region
