' Renders a MERGE statement from a target table and alias, a source table and alias, and the key
' columns that form the ON condition. The optional WHEN MATCHED, WHEN NOT MATCHED and WHEN NOT
' MATCHED BY SOURCE clauses are attached through properties after construction. Each clause
' renders its own text, and SQL writes them in that fixed order.
Imports System.Text

Friend Class SentenciaMerge
    Implements ISql

    Property NombreTablaTarget As String
    Property TargetAlias As String
    Property TablaSource As String
    Property NombreAliasSource As String
    Property KeyColumns As IEnumerable(Of Column)
    Property ClausulaWhenMatched As ClausulaWhenMatched
    Property ClausulaWhenNotMatched As ClausulaWhenNotMatched
    Property ClausulaWhenNotMatchedBySource As ClausulaWhenNotMatchedBySource

    Sub New(ByVal tablaDestino As String, aliasDestino As String, ByVal tablaOrigen As String, ByVal aliasOrigen As String, ByVal keyColumns As IEnumerable(Of Column))
        Me.NombreTablaTarget = tablaDestino
        Me.TargetAlias = aliasDestino
        Me.TablaSource = tablaOrigen
        Me.NombreAliasSource = aliasOrigen
        Me.KeyColumns = keyColumns
    End Sub

    Public Property Nombre As String Implements ISql.Nombre
        Get
            Return "MERGE"
        End Get
        Set(ByVal value As String)
            Throw New QueryException("Not aplicable", Nothing)
        End Set
    End Property

    Public Function SQL(ByVal config As Config) As String Implements ISql.SQL
        ' An ON condition needs at least one key, so an empty KeyColumns fails here before any
        ' text is built.
        If KeyColumns.Count = 0 Then
            Throw New CronoException("Es necesario indicar los campos clave del MERGE.")
        End If
        Dim aliasSource = NombreAliasSource.EncorchetaSiToca
        ' When the source name equals its alias, only the processed alias is written. For example,
        ' "Stage" with alias "s" yields "Stage AS s". The target instead keeps its raw name when
        ' name and alias match.
        Dim sourceTable = If(TablaSource = NombreAliasSource, aliasSource, StringUtils.Format("{0} AS {1}", TablaSource, aliasSource))
        Dim targetTable = If(NombreTablaTarget = TargetAlias, NombreTablaTarget, StringUtils.Format("{0} AS {1}", NombreTablaTarget, TargetAlias.EncorchetaSiToca))
        Dim contenido As New StringBuilder
        contenido.AppendLine("MERGE " & targetTable)
        ' Each key column builds its own equality predicate from the source alias and the
        ' processed target alias. JoinAND combines these into the ON condition.
        Dim selfEqualization As String = KeyColumns.Select(Function(s) s.IqualityPredicate(aliasSource, TargetAlias.EncorchetaSiToca)).JoinAND
        contenido.AppendLine(String.Format("USING {0} ON {1}", sourceTable, selfEqualization))
        ' Any clause left as Nothing is skipped, so a MERGE with none of them still renders MERGE
        ' and USING lines.
        If Me.ClausulaWhenMatched IsNot Nothing Then
            contenido.AppendLine(Me.ClausulaWhenMatched.ToString)
        End If
        If Me.ClausulaWhenNotMatched IsNot Nothing Then
            contenido.AppendLine(Me.ClausulaWhenNotMatched.ToString)
        End If
        If Me.ClausulaWhenNotMatchedBySource IsNot Nothing Then
            contenido.AppendLine(Me.ClausulaWhenNotMatchedBySource.ToString)
        End If
        Return contenido.ToString.TrimCrLf & ";"
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return False
    End Function
End Class
