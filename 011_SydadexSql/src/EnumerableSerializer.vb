' Turns a sequence into script text, skipping Nothing elements and serializing each remaining one
' through CronoConvert. Serialize chooses between a blank-line-separated block, a one-line
' parenthesised list and a multi-line list built with Tabulado; SerializeTabular uses each element
' type's tabular form instead.
Imports System.Text

<SerializationPriority(SerializationPriorities.Low)>
Friend Class EnumerableSerializer
  Inherits CustomSerializer(Of System.Collections.IEnumerable)

  Public Sub New(ByVal items As System.Collections.IEnumerable)
    MyBase.New(items)
    Me.Items = items
  End Sub

  Public Overrides Function Serialize() As String
    Dim sBuilder = New StringBuilder()
    Dim listSer As List(Of String)
    Dim mustBeSerializedInOneLine As Boolean
    ' When the first non-null element is an IDataSource, or its type's SerializeInOneLine returns
    ' True, the single-line branch below is ruled out; later elements are not checked.
    If TypeOf Me.Items.FirstNotNull(Of Object)() Is IDataSource Then
      mustBeSerializedInOneLine = True
    Else
      Dim firstType As Type = Me.Items.FirstNotNull(Of Object)()?.GetType()
      mustBeSerializedInOneLine = firstType IsNot Nothing AndAlso firstType.SerializeInOneLine()
    End If
    listSer = Me.Items.Cast(Of Object).Where(Function(v) v IsNot Nothing).Select(Function(v) CronoConvert.CronoSerialize(v).TrimCrLf()).ToList()


    Dim bigSentence As Boolean
    If listSer.Count > 1 AndAlso listSer.TrueForAll(Function(s) TypeOf s Is String) Then
      ' Example: five serialized items whose comma-joined text runs past 50 characters set
      ' bigSentence, which sends the output to the multi-line branch.
      bigSentence = listSer.JoinComma().Length > 50
    Else
      bigSentence = False
    End If


    ' Sequence types that report IsSqlCodeType are joined with blank lines and returned without
    ' parentheses.
    If Me.Items.GetType().IsSqlCodeType Then
      Return String.Join(vbCrLf & vbCrLf, listSer)
    ElseIf bigSentence = False AndAlso listSer.TrueForAll(Function(s) s.Lineas().Count = 1) AndAlso Not mustBeSerializedInOneLine Then
      sBuilder.Append($"({String.Join(", ", listSer)})")
    Else
      sBuilder.AppendLine("(")
      sBuilder.AppendLine(String.Join("," & vbCrLf, listSer).Tabulado())
      sBuilder.AppendLine(")")
    End If
    Return sBuilder.ToString.TrimCrLf()
  End Function

  Public Overrides Function SerializeTabular() As String
    Dim listSer As List(Of String) = Me.Items.SkipNulls().Cast(Of Object).Select(Function(v) v.GetType().SerializeTabularValue(v).TrimCrLf()).ToList()
    Dim check As Boolean = Me.Items.ToLista().TrueForAll(Function(i) i.GetType().GetSerializerType() Is GetType(SdlSerializer))
    If listSer.Count = 0 Then Return "()"
    If Not check Then Return listSer.Entreparentesis()
    If listSer.Count = 1 AndAlso listSer.AllOneLine() Then Return listSer.Entreparentesis()
    Return String.Join(vbCrLf, listSer)
  End Function

  Public Property Items As IEnumerable
End Class
