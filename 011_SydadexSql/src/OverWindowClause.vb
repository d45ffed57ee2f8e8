''' <summary>
''' Represents a window definition with optional PARTITION BY, ORDER BY and frame parts.
''' DefinitionCode renders the parts that are present, in that order, separated by spaces. Code
''' wraps that text in OVER (...) unless the parent node is a WindowArgument, in which case it
''' returns the bare definition.
''' </summary>
Friend Class OverWindowClause
    Inherits ScriptNode


    Sub New(Partition As PartitionBy, OrderBy As OrderByList, FrameInfo As Framing)
        Me.Partition = Partition
        Me.OrderBy = OrderBy
        Me.Frame = FrameInfo
    End Sub

    Friend ReadOnly Partition As PartitionBy
    Friend ReadOnly OrderBy As OrderByList
    Friend ReadOnly Frame As Framing

    Public ReadOnly Property HasDefinition As Boolean
        Get
            ' True when at least one of the three parts is present.
            Return (Me.Partition IsNot Nothing OrElse Me.OrderBy IsNot Nothing) Or Me.Frame IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsWindowArgument As Boolean
        Get
            Return TypeOf Me.Padre Is WindowArgument
        End Get
    End Property

    Friend Function PartitionCode(config As Config) As String
        If Me.Partition Is Nothing Then
            Return String.Empty
        End If

        Return Me.Partition?.Code(config)
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If Me.IsWindowArgument Then
            Return Me.DefinitionCode(config)

        Else
            Return $"OVER ({Me.DefinitionCode(config)})"

        End If
    End Function

    Friend Function DefinitionCode(config As Config) As SqlString
        Dim SqlOverClause As New List(Of String)

        If Me.Partition IsNot Nothing Then
            SqlOverClause.Add(Me.Partition.Code(config))
        End If

        If Me.OrderBy IsNot Nothing Then
            ' Items are rendered with OrderOverSQL, as OrderByList.Code does, but the ORDER BY
            ' prefix is added here.
            Dim orderItemList = Me.OrderBy.Items.Select(Function(id) id.OrderOverSQL(config))
            SqlOverClause.Add($"ORDER BY {orderItemList.Join(",")}")
        End If


        If Me.Frame IsNot Nothing Then
            SqlOverClause.Add(Me.Frame.Code(config))
        End If

        ' A PartitionBy without a column list can render as Nothing, so the parts go through
        ' SkipNulls before being joined with spaces.
        Return SqlOverClause.SkipNulls.JoinSpace
    End Function


End Class
