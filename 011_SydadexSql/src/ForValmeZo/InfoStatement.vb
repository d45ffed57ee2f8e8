Imports System.Reflection

''' <summary>
''' A part of an INFO block (a markdown panel of ValmeZo: CATALOG LOCATION, CHART, DATA COLUMN...).
''' </summary>
Public Interface IInfoElement
End Interface

''' <summary>
''' An INFO block: the INFO (Type='...') line and, one a line, the SDL objects that describe the
''' panel. Read from its text with SydadexDeserialize(Of InfoStatement).
''' </summary>
<SDL("INFO", SerializationModes.InOneLine)>
Public Class InfoStatement

    Public Property Type As String

    <NoSerialize>
    Public Property Elements As IEnumerable(Of IInfoElement) = New IInfoElement() {}

    ''' <summary>The value of the INFO line's property of that name, as T (default when it is not set).</summary>
    Public Function GetProperty(Of T)(name As String) As T
        Dim p = Me.GetType.GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If p Is Nothing OrElse p.GetIndexParameters.Length > 0 Then Return Nothing
        Dim value = p.GetValue(Me)
        If value Is Nothing Then Return Nothing
        Return CType(GetType(T).CreateFrom(value), T)
    End Function

End Class

''' <summary>
''' Reads an INFO block of several lines: the INFO object gives the block, the other objects its elements.
''' </summary>
Public Class InfoStatementSerializer
    Inherits CustomSerializer(Of InfoStatement)
    Implements IDeserializer

    Private ReadOnly Statements As IEnumerable(Of IInstruccion)

    Public Sub New(item As InfoStatement)
        MyBase.New(item)
    End Sub

    Public Sub New(statements As IEnumerable(Of IInstruccion))
        Me.Statements = statements
    End Sub

    Public Overrides Function Serialize() As String
        Dim lines As New List(Of String) From {$"INFO (Type={StringSerializer.EntreComilla(Item.Type)})"}
        lines.AddRange(Item.Elements.EmptyIfNull.Select(Function(e) CronoSerialize(e).EnUnaLinea))
        Return String.Join(Environment.NewLine, lines)
    End Function

    Public Function Deserialize() As Object Implements IDeserializer.Deserialize
        Dim values = Statements.OfType(Of IGenericObject).Select(Function(g) g.Value).ToList
        Dim result = If(values.OfType(Of InfoStatement).FirstOrDefault, New InfoStatement)
        result.Elements = values.OfType(Of IInfoElement).ToList
        Return result
    End Function

End Class
