' Turns CSV text into a typed DataTable, and can also derive parent links and hierarchy paths from
' a leading mark on each row's first cell. Lines cleans the text, SeparadorEfectivo detects the
' delimiter, and StringTable splits each line into an all-string table. Table then calls
' CreateEmptyTable to infer a Double or String type for each column and converts every cell
' through GetTypedValue. When ParentIndexColumnName is set, Table also passes each row to
' SetHierarchy. SetHierarchy needs rows in their original order, because it looks back through
' DicLevels, and it uses the LevelColumns that CreateEmptyTable filled.
Imports System.Globalization

''' <summary>
''' Assumes that the table has a field like this: "*>>>" for the first row, "*>Row at level 1" for the second, 
''' "*>>Row at level 2" for the third, "*>Another row at level 1" for the fourth, "*>>Yet Another row at level 2" for the fifth
''' to specify the hierarchy, and that there is a ParentIndexColumnName, which will be created in each resulting row, 
''' marking the row index of the parent row.
''' </summary>
Public Class CsvToTableBuilder
  Property CSV As String
  Property WithColumnNames As Boolean = True
  Property Separator As String
  Public Property IndexColumnName As String
  Public Property ParentIndexColumnName As String
  Public Property LevelColumnName As String
  Public Property IndexHierarchyColumnName As String
  Public Property IdHierarchyColumnName As String
  Public Property IdColumnName As String
  Public Property ParentIdColumnName As String

  ''' <summary>
  ''' Nesting level of each row already passed to SetHierarchy, searched to find a later row's
  ''' parent.
  ''' </summary>
  Dim DicLevels As New Dictionary(Of DataRow, Integer)
  ''' <summary>
  ''' The ten per-level columns created by CreateEmptyTable, in level order, so ElementAt(level)
  ''' picks a level's column.
  ''' </summary>
  Dim LevelColumns As New List(Of DataColumn)

  Public Sub New(csv As String)
    Me.CSV = csv
  End Sub


  Public ReadOnly Property IsHierarchical As Boolean
    Get
      Return ParentIndexColumnName IsNot Nothing
    End Get
  End Property


  ''' <summary>
  ''' Sentinel meaning the separator has not been detected yet; after detection it holds the
  ''' separator, or Nothing when no candidate fits every line.
  ''' </summary>
  Dim _SeparadorEfectivo As String = "???"
  Dim _Lines As IEnumerable(Of String)

  Friend Const HexProperty As String = "HEX"
  Friend Const IsCsv As String = "CSV"


  Friend ReadOnly Property StringTable As DataTable
    Get
      Dim TablaVacia = New DataTable
      ColumnNames.ToList.ForEach(Function(name) TablaVacia.AddColumn(Of String)(name))
      ' The header line is skipped when WithColumnNames is set; when the table has one column the
      ' whole line becomes its cell, so a missing separator never splits it.
      For Each Linea In Lines.Skip(If(WithColumnNames, 1, 0))
        Dim columnCount = TablaVacia.DataColumns.Count
        Dim Row As Object()
        If columnCount = 1 Then
          Row = {Linea}
        Else
          Row = Linea.SplitConsiderandoComillas(SeparadorEfectivo).Select(Function(cell) cell.SinComillas).ToArray
        End If
        TablaVacia.Rows.Add(Row)
      Next

      Return TablaVacia
    End Get
  End Property

  Public ReadOnly Property Table As DataTable
    Get
      Dim TablaStrings = StringTable
      Dim TablaEmpty = CreateEmptyTable(TablaStrings)
      Dim rowIndex = 0
      Dim columns = TablaStrings.DataColumns.Select(
                          Function(sourceColumn) TablaEmpty.GetColumn(sourceColumn.ColumnName)).ToList
      For Each SourceRow In TablaStrings.DataRows
        Dim DestinationRow = TablaEmpty.NewRow
        ' Zero-based position of the row among the data lines; SetHierarchy reads it back as the
        ' parent reference and path segment, so hierarchy needs IndexColumnName set.
        If IndexColumnName IsNot Nothing Then DestinationRow(IndexColumnName) = rowIndex
        For Each Dc In columns

          Dim stringvalue As String = SourceRow(Dc.ColumnName)

          ' The mark is stripped only for the typed value; SetHierarchy below still receives the
          ' untrimmed cell so it can count the depth.
          If IsHierarchical() AndAlso Dc Is columns.First Then
            stringvalue = stringvalue.TrimStart(HierarchicalMark)
          End If

          DestinationRow(Dc) = GetTypedValue(Dc, stringvalue)
        Next

        If IsHierarchical() Then
          Dim stringvalue As String = SourceRow(columns.First.ColumnName)
          SetHierarchy(DestinationRow, stringvalue)
        End If
        TablaEmpty.Rows.Add(DestinationRow)

        rowIndex += 1
      Next
      ' Level columns that no row reached are dropped, e.g. Level3 to Level9 when the deepest row
      ' is at level 2.
      For Each lc In LevelColumns
        If lc.DistinctValues.SkipDbNulls.IsEmpty Then
          TablaEmpty.Columns.Remove(lc)
        End If
      Next
      Return TablaEmpty
    End Get
  End Property

  Private Sub SetHierarchy(row As DataRow, stringvalue As String)
    ' Depth is the number of leading mark characters removed; e.g. with mark '>' the cell '>>B'
    ' has length 3 and trims to 'B', so its level is 2.
    Dim MyLevel = stringvalue.Length
    stringvalue = stringvalue.TrimStart(HierarchicalMark)
    MyLevel -= stringvalue.Length
    DicLevels.Add(row, MyLevel)
    ' The parent is the last entry enumerated from DicLevels whose level is smaller, i.e. the
    ' nearest shallower row seen before; with no such entry the row is top level and its parent
    ' index stays null.
    Dim candidateParents = DicLevels.Where(Function(kv) kv.Value < MyLevel).Select(Function(kv) kv.Key)
    Dim LastParentCandidate = candidateParents.LastOrDefault
    Dim ParentLevel = 0
    If LastParentCandidate IsNot Nothing Then
      row(ParentIndexColumnName) = LastParentCandidate(IndexColumnName)
      If LevelColumnName IsNot Nothing Then
        ' The child's level is one more than the parent's, and the parent's level columns up to
        ' that depth are copied, so each row carries its ancestors' indexes.
        ParentLevel = LastParentCandidate(LevelColumnName) + 1
        For Each LevelColumn In LevelColumns.Take(ParentLevel)
          row(LevelColumn) = LastParentCandidate(LevelColumn)
        Next

      End If
      If IdColumnName IsNot Nothing AndAlso ParentIdColumnName IsNot Nothing Then
        row(ParentIdColumnName) = LastParentCandidate(IdColumnName)
      End If
    End If
    If IndexHierarchyColumnName IsNot Nothing Then
      ' Paths extend the parent's path and start from '/' at the top; e.g. root index 0 gives
      ' '/0/', and its child at index 1 gives '/0/1/'.
      Dim LastParentIndex = (LastParentCandidate?.GetItem(Of String)(IndexHierarchyColumnName)).IfIsNull("/")
      row(IndexHierarchyColumnName) = $"{LastParentIndex}{row(IndexColumnName)}/"
    End If

    If IdHierarchyColumnName IsNot Nothing AndAlso IdColumnName IsNot Nothing Then
      Dim LastParentId = (LastParentCandidate?.GetItem(Of String)(IdHierarchyColumnName)).IfIsNull("/")
      row(IdHierarchyColumnName) = $"{LastParentId}{row(IdColumnName)}/"
    End If

    If LevelColumnName IsNot Nothing Then
      ' The row writes its own index into the column for its level; e.g. the child at index 1 of
      ' root 0 gets Level0=0, Level1=1 and level 1.
      row(LevelColumns.ElementAt(ParentLevel)) = row(IndexColumnName)
      row(LevelColumnName) = ParentLevel
    End If

  End Sub

  Friend Function CreateEmptyTable(sourceTable As DataTable) As DataTable
    Dim tabla = New DataTable
    tabla.SetExtendedMark(IsCsv)
    If IndexColumnName IsNot Nothing Then tabla.AddColumn(Of Integer)(IndexColumnName)
    If ParentIndexColumnName IsNot Nothing Then tabla.AddColumn(Of Integer?)(ParentIndexColumnName)
    If LevelColumnName IsNot Nothing Then
      tabla.AddColumn(Of Integer)(LevelColumnName)
      ' Ten columns, suffixed 0 to 9, are the only places the level path can be recorded, so a row
      ' deeper than level 9 has no column of its own.
      For lvl = 0 To 9
        LevelColumns.Add(tabla.AddColumn(Of Integer?)(LevelColumnName & lvl))
      Next
    End If
    If IndexHierarchyColumnName IsNot Nothing Then tabla.AddColumn(Of String)(IndexHierarchyColumnName)
    If IdHierarchyColumnName IsNot Nothing Then tabla.AddColumn(Of String)(IdHierarchyColumnName)
    Dim columns As New List(Of DataColumn)
    For Each Dc In sourceTable.DataColumns
      Dim commonValues = Dc.DistinctValues.Cast(Of String).SkipEmpties.ToList
      ' A column is Double when every non-empty distinct value is numeric, so a column whose cells
      ' are all empty also becomes Double; anything else stays String.
      Dim dataType = If(commonValues.TrueForAll(Function(item) Maths.IsNumeric(item)), GetType(Double), GetType(String))
      Dim newcolumn = tabla.Columns.Add(Dc.ColumnName, dataType)
      newcolumn.AllowDBNull = True
      columns.Add(newcolumn)
      ' The parent id column is added right after the id column and takes that column's source
      ' type.
      If ParentIdColumnName IsNot Nothing AndAlso Dc.ColumnName.EsEquivalente(IdColumnName) Then
        tabla.Columns.Add(ParentIdColumnName, Dc.DataType)
      End If
    Next

    Return tabla
  End Function

  Private Function GetTypedValue(dc As DataColumn, item As String) As Object
    If Not dc.DataType.IsNumericType Then Return item
    If item.IsNullOrEmpty Then Return DBNull.Value

    ' Hex literals are converted directly, and the column gets the HEX extended mark.
    If item.StartsWith("0x") Then
      dc.SetExtendedMark(HexProperty)
      Return item.HexToInteger
    End If
    ' The text is parsed both invariantly and with the current culture, and the result closer to
    ' zero is kept; e.g. under a comma-decimal culture '1,5' reads as 15 invariantly and 1.5
    ' locally, so 1.5 is kept. Text that either parse rejects throws.
    Dim csvHasPeriods = CDbl(Double.Parse(item, CultureInfo.InvariantCulture))
    Dim csvHasComma = CDbl(Double.Parse(item))
    Return If(csvHasPeriods > 0, Math.Min(csvHasPeriods, csvHasComma), Math.Max(csvHasPeriods, csvHasComma))

  End Function

  Friend ReadOnly Property ColumnNames As IEnumerable(Of String)
    Get
      If Not WithColumnNames Then
        ' Without a header, the columns are named c1, c2 and so on, with the count taken from the
        ' first line.
        Return Enumerable.Range(1, ColumnCount).Select(Function(i) "c" & i)
      End If
      Return Lines.First.SplitConsiderandoComillas(SeparadorEfectivo).Select(Function(s) s.SinComillas.TrimAllWhitespace).ToList
    End Get
  End Property

  Private ReadOnly Property ColumnCount() As Integer
    Get
      ' When no separator was detected, each line is a single column.
      If SeparadorEfectivo Is Nothing Then Return 1
      Return Lines.First.Split(SeparadorEfectivo).Count
    End Get
  End Property

  Public ReadOnly Property SeparadorEfectivo As String
    Get
      If Separator IsNot Nothing Then Return Separator
      If _SeparadorEfectivo = "???" Then
        _SeparadorEfectivo = Nothing
        ' Candidates that split the first line into more fields are tried first, and any that
        ' leaves the first line as a single field is discarded.
        Dim separadoresCandidatos =
          {vbTab, "|", ";", ","}.Select(Function(c) New With {c, .num = Lines.First.SplitConsiderandoComillas(c).Count}).
         OrderByDescending(Function(i) i.num).Where(Function(i) i.num <> 1).Select(Function(i) i.c).ToList
        For Each candidateSeparator In separadoresCandidatos
          Dim ColumnCount = Lines.First.SplitConsiderandoComillas(candidateSeparator).Count
          ' A candidate is accepted only if every line splits into the same number of fields as
          ' the first line; if none does, the result stays Nothing.
          If Lines.TrueForAll(Function(s) s.SplitConsiderandoComillas(candidateSeparator).Count = ColumnCount) Then
            _SeparadorEfectivo = candidateSeparator
            Exit For
          End If
        Next
      End If
      Return _SeparadorEfectivo
    End Get
  End Property


  Friend ReadOnly Property Lines As List(Of String)
    Get
      If _Lines Is Nothing Then
        ' Trailing whitespace is removed and blank lines are dropped; the result is computed once
        ' and cached.
        _Lines = (From s In CSV.Lines Let x = s.TrimEnd Where Not String.IsNullOrEmpty(x) Select x).ToList
        ' A line that is exactly '---' ends a preamble: that line and everything before its first
        ' occurrence are discarded.
        If _Lines.Contains("---") Then
          _Lines = _Lines.SkipWhile(Function(s) s <> "---").Skip(1).ToList
        End If
      End If
      Return _Lines
    End Get
  End Property

  Dim _HierarchicalMark As String

  Public ReadOnly Property HierarchicalMark As String
    Get
      If Not IsHierarchical Then Return Nothing
      If _HierarchicalMark Is Nothing Then
        ' The mark is the first character of the first line that starts with an asterisk, a space,
        ' a tab or '>'; it is found once and cached.
        Dim hierarchicalMarks = $"* {vbTab}>"
        _HierarchicalMark = (From line In Lines Let firstChar = line.Left(1) Where hierarchicalMarks.Contains(firstChar) Select firstChar).FirstOrDefault
      End If
      Return _HierarchicalMark
    End Get
  End Property
End Class
