' Renders a MERGE statement and its WHEN clauses as SQL text. MergeStm.SqlCode writes, in order,
' an optional WITH list, MERGE INTO the target, and USING source ON the search predicates. It then
' asks each present WHEN node for its own code, one after another, and ends the text with a
' semicolon. WithStm must be assigned before SqlCode runs, because its Nodes are read without a
' null check.
Imports System.Text

Friend Class MergeStm
    Inherits DMLStm

    Public Property WithStm As WithList
    Private MergeTable As TableIdentifierAsAlias
    Private UsingTable As QueryTable
    Private SearchList As PredicateList
    Private WhenMatched As WhenMatched
    Private WhenNotMatched As WhenNotMatched
    Private WhenNotMatchedBySource As WhenNotMatchedBySource

    Public Sub New(t1 As TableIdentifierAsAlias, t2 As QueryTable, sl As PredicateList, whenMatched As WhenMatched,
                   whenNot As WhenNotMatched, whenNotBySource As WhenNotMatchedBySource)
        ' The target's TableIdentifier goes to the base DMLStm as the table the statement acts on.
        ' The alias wrapper is kept only for rendering.
        MyBase.New(InstructionType.Merge, t1.TableIdentifier)
        MergeTable = t1
        UsingTable = t2
        SearchList = sl
        Me.WhenMatched = whenMatched
        Me.WhenNotMatched = whenNot
        Me.WhenNotMatchedBySource = whenNotBySource
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim sb As New StringBuilder
        ' An empty WITH list writes nothing. Its trailing line break is trimmed so that MERGE
        ' starts on the next line.
        If WithStm.Nodes.Count <> 0 Then
            sb.AppendLine(WithStm.Code(config).TrimCrLf)
        End If
        ' INTO tells this MERGE from the ETL one (MERGE [type] table ...) when the script is read back.
        sb.AppendLine("MERGE INTO " & MergeTable.Code(config))
        sb.AppendLine($"USING {UsingTable.Code(config)} ON {SearchList.Code(config)}")

        If Me.WhenMatched IsNot Nothing Then
            sb.AppendLine(Me.WhenMatched.Code(config))
        End If

        If Me.WhenNotMatched IsNot Nothing Then
            sb.AppendLine(Me.WhenNotMatched.Code(config))
        End If

        If Me.WhenNotMatchedBySource IsNot Nothing Then
            sb.AppendLine(Me.WhenNotMatchedBySource.Code(config))
        End If

        ' The final line break is trimmed first, so the semicolon closes the last WHEN clause on
        ' its own line rather than standing on an empty one.
        Return sb.ToString.TrimCrLf + ";"
    End Function
End Class


Friend Class WhenMatched
    Inherits ScriptNode

    Private WhenMatchedAnd As WhenMatchedAnd
    Private Columns As ColumnAsignmentList

    Public Sub New(w As WhenMatchedAnd, c As ColumnAsignmentList)
        Me.WhenMatchedAnd = w
        Columns = c
    End Sub


    ''' <summary>
    ''' The condition's SearchList is written directly after "AND". WhenMatchedAnd.Code is not used
    ''' here, since it adds its own " AND ". For a condition t.x&gt;0, this gives "WHEN MATCHED AND
    ''' t.x&gt;0 THEN UPDATE SET", followed by the assignments.
    ''' </summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Dim sb As New StringBuilder
        If Me.WhenMatchedAnd Is Nothing Then
            sb.AppendLine("WHEN MATCHED THEN UPDATE SET")
        Else
            sb.AppendLine($"WHEN MATCHED AND { Me.WhenMatchedAnd.SearchList.Code(config)} THEN UPDATE SET")
        End If

        ' Assignments are joined with a comma and a line break, then indented as one block under
        ' the header line.
        sb.Append(Columns.CodeNodes(config, "," & vbCrLf).Tabulado)

        Return sb.ToString
    End Function
End Class


Friend Class WhenMatchedAnd
    Inherits ScriptNode

    Public Property SearchList As PredicateList

    Public Sub New(s As PredicateList)
        SearchList = s
    End Sub


    ''' <summary>
    ''' The leading space and AND let WhenNotMatchedBySource insert this text straight after "BY
    ''' SOURCE" with no extra spacing.
    ''' </summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Return " AND " & SearchList.Code(config)
    End Function

End Class


Friend Class WhenNotMatched
    Inherits ScriptNode

    Private ColumnnameList As ColumnNameList
    Private ExpressionList As ExpressionList
    Public Property WithList As WithList
    Public Sub New(campos As ColumnNameList, values As ExpressionList)
        ColumnnameList = campos
        Me.ExpressionList = values
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim sb As New StringBuilder
        sb.AppendLine($"WHEN NOT MATCHED THEN INSERT ({ColumnnameList.Code(config)}) VALUES (")
        ' The closing parenthesis is added before indenting, so it sits at the end of the last
        ' value inside the indented block.
        sb.Append($"{ Me.ExpressionList.CodeNodes(config, "," & vbCrLf)})".Tabulado)
        Return sb.ToString
    End Function
End Class


Friend Class WhenNotMatchedBySource
    Inherits ScriptNode

    Private WhenMatchedAnd As WhenMatchedAnd
    Private WhenNotMatchedBySourceAction As WhenNotMatchedBySourceAction

    Public Sub New(wAnd As WhenMatchedAnd, a As WhenNotMatchedBySourceAction)
        Me.WhenNotMatchedBySourceAction = a
        Me.WhenMatchedAnd = wAnd
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString

        Dim sb As New StringBuilder

        Dim s = ""
        ' With no extra condition, s stays empty and the clause reads "WHEN NOT MATCHED BY SOURCE
        ' THEN ...".
        If Me.WhenMatchedAnd IsNot Nothing Then s = Me.WhenMatchedAnd.Code(config)

        sb.AppendLine($"WHEN NOT MATCHED BY SOURCE{s} THEN {WhenNotMatchedBySourceAction.Code(config)}")

        Return sb.ToString
    End Function
End Class


Friend Class WhenNotMatchedBySourceAction
    Inherits ScriptNode

    Private Columns As ColumnAsignmentList

    Public Sub New()
    End Sub

    Public Sub New(c As ColumnAsignmentList)
        Me.Columns = c
    End Sub

    ''' <summary>
    ''' With no assignments, the action is DELETE. It is indented on its own new line after THEN.
    ''' Otherwise it is UPDATE SET followed by the assignments, one per line, joined by commas and
    ''' indented.
    ''' </summary>
    Friend Overrides Function Code(config As Config) As SqlString
        If Me.Columns Is Nothing Then
            Return vbCrLf + "DELETE".Tabulado
        End If

        Return "UPDATE SET" + vbCrLf + Columns.CodeNodes(config, "," & vbCrLf).Tabulado
    End Function
End Class
