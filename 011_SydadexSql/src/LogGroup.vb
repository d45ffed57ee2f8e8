''' <summary>
''' Groups a set of LogTime entries and reports on them as one unit. Category expects every item to
''' share one category, since Single throws when there are none or several. Name gives the common
''' name, or falls back to that category when the names differ. Duration and TotalDuration add up
''' the items' own and total times in milliseconds, passed through Round(2). LogNames splits the
''' group by name into smaller LogGroups, ordered by summed Duration from largest to smallest.
''' </summary>
Public Class LogGroup
    Public ReadOnly Property Items As List(Of LogTime)

    Public Sub New(items As IEnumerable(Of LogTime))
        Me._Items = items.ToList
    End Sub

    Public ReadOnly Property Category As String
        Get
            Return Items _
                .Select(Function(i) New With {i, .n = i.Category}) _
                .Select(Function(a) a.n) _
                .Distinct _
                .Single
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Dim Names = Items _
                .Select(Function(i) New With {i, .n = i.Name}) _
                .Select(Function(a) a.n) _
                .Distinct
            If Names.Count <> 1 Then Return Me.Category
            Return Names.Single()
        End Get
    End Property

    Public ReadOnly Property Duration As Double
        Get
            Return Items.Sum(Function(i) i.Duration.TotalMilliseconds).Round(2)
        End Get
    End Property

    Public ReadOnly Property TotalDuration As Double
        Get
            Return Items.Sum(Function(i) i.TotalDuration.TotalMilliseconds).Round(2)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Public ReadOnly Property LogNames As List(Of LogGroup)
        Get
            Return Items _
                .GroupBy(Function(logItem) logItem.Name, Function(Name, s) New With {Name, .Names = s}) _
                .Select(Function(a) New With {a, .n = New LogGroup(a.Names)}) _
                .OrderByDescending(Function(c) c.n.Duration) _
                .Select(Function(c) c.n) _
                .ToList
        End Get
    End Property

End Class
