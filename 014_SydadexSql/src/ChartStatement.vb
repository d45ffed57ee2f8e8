''' <summary>
''' Represents CHART and GRID statements. Each statement holds a query and an optional list of chart
''' elements, and writes them back as script text. A ChartElementList gathers ChartStatementElement
''' nodes, and each node wraps a GenericObjectValue whose Value is exposed as an IChartElement. The
''' statement constructor copies those values into Elements. RenreVoCode emits the keyword line,
''' then the element list passed through Tabulado, then the query's code.
''' </summary>
Public Class ChartStatement
    Inherits ActionStatement

    Private _Query As IQueryStatement
    Public ReadOnly Property Query As IQueryStatement
        Get
            Return _Query
        End Get
    End Property

    Private _Elements As New List(Of IChartElement)
    Public ReadOnly Property Elements As List(Of IChartElement)
        Get
            Return _Elements
        End Get
    End Property

    Private ChartElementList As ChartElementList
    Friend Sub New(elements As ChartElementList, query As IQueryStatement)
        MyBase.New(InstructionType.Chart)
        Me.ChartElementList = elements
        ' Elements is filled once here, in Items order. Script text is written from
        ' ChartElementList, not from Elements, so later edits to Elements never change
        ' RenreVoCode output.
        For Each element In elements?.Items.EmptyIfNull
            Me.Elements.Add(element.Item)
        Next
        Me._Query = query
    End Sub

    Friend Overrides Function RenreVoCode(Config As Config) As SqlString
        Dim Sb As New System.Text.StringBuilder

        Sb.AppendLine("CHART")
        ' A null list writes no element line, so the output is only the keyword line followed by
        ' the query code.
        If Not ChartElementList Is Nothing Then
            Sb.AppendLine(ChartElementList.Code(Config).Tabulado)
        End If
        Sb.AppendLine(Query.Code(Config))

        Return Sb.ToString
    End Function

End Class

Friend Class ChartElementList
    Inherits ScriptNodeList(Of ChartStatementElement)

    Sub New(item As ChartStatementElement)
        MyBase.New(item)
    End Sub

    ''' <summary>
    ''' Each element is flattened to one line with EnUnaLinea and the lines are joined, so two
    ''' elements give two lines that the statement then handles as one block.
    ''' </summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Return Items.Select(Function(item) item.Code(config).EnUnaLinea).JoinLines
    End Function
End Class

Public Class ChartStatementElement
    Inherits ScriptNode

    ''' <summary>
    ''' Code writes this object back as script text, while Item exposes its Value.
    ''' </summary>
    Friend ObjectStm As GenericObjectValue
    Friend Sub New(obj As GenericObjectValue)
        ObjectStm = obj
    End Sub
    Friend Overrides Function Code(config As Config) As SqlString
        Return ObjectStm.Code(config).EnUnaLinea
    End Function

    ''' <summary>
    ''' Read from ObjectStm on every access, whereas the statement constructors copy it only once.
    ''' </summary>
    Public ReadOnly Property Item As IChartElement
        Get
            Return ObjectStm.Value
        End Get
    End Property
End Class

Public Class GridStatement
    Inherits ActionStatement

    Private _Query As IQueryStatement
    Public ReadOnly Property Query As IQueryStatement
        Get
            Return _Query
        End Get
    End Property

    Private _Elements As New List(Of IChartElement)
    Public ReadOnly Property Elements As List(Of IChartElement)
        Get
            Return _Elements
        End Get
    End Property

    Private ElementList As ChartElementList
    Friend Sub New(elements As ChartElementList, query As IQueryStatement)
        MyBase.New(InstructionType.Chart)
        Me.ElementList = elements
        ' When elements is Nothing, the null-conditional yields Nothing, EmptyIfNull gives no
        ' iterations, and Elements stays empty.
        For Each element In elements?.Items.EmptyIfNull
            Me.Elements.Add(element.Item)
        Next
        Me._Query = query
    End Sub

    ''' <summary>
    ''' Works the same way as ChartStatement.RenreVoCode, but with GRID as the keyword line.
    ''' </summary>
    Friend Overrides Function RenreVoCode(Config As Config) As SqlString
        Dim Sb As New System.Text.StringBuilder

        Sb.AppendLine("GRID")
        If Not ElementList Is Nothing Then
            Sb.AppendLine(ElementList.Code(Config).Tabulado)
        End If
        Sb.AppendLine(Query.Code(Config))

        Return Sb.ToString
    End Function

End Class
