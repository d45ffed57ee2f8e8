Imports System.Text.Json
Imports Sydadex.Sql

Public Class JsonPath
    ' Constante para representar la clave especial de índice de arrays.
    Public Const IndexKeyPath As String = "_index"

    Public Property Parent As JsonPath

    Public Property Element As JsonElement

    Public Sub New(element As JsonElement, Optional parent As JsonPath = Nothing)
        Me.Element = element
        Me.Parent = parent
    End Sub

    ' Función principal para navegar rutas.
    Public Function SelectPath(path As String, Optional index As Integer = 0) As IEnumerable(Of JsonPath)
        If HasCustomColumnName(path) Then
            ' A leading token ending in ':' is a column label and is dropped: "Total: $.a.b"
            ' navigates "$.a.b".
            Return SelectPath(path.Split(" ").Skip(1).Join(" "), index)
        End If
        ' Caso base: devolver el elemento actual si la ruta está vacía.
        If path.IsNullOrEmpty Or path = "$" Then
            If Element.IsArray Then
                ' An empty path on an array returns its items, not the array itself.
                Return SelectPath("[*]")
            Else
                Return {Me}
            End If
        End If

        ' Caso especial: ruta relativa al nivel actual.
        If path.StartsWith(".") Then Return SelectPath(path.Substring(1))

        ' Caso especial: acceso al padre.
        If path.StartsWith("$$") Then
            ' "$$" moves to Parent keeping one "$", so "$$.x" reads x from the parent; Parent must
            ' be set.
            Return Parent.SelectPath(path.Substring(1))
        End If

        ' Caso especial: acceso a la raíz.
        If path.StartsWith("$") Then Return SelectPath(path.Substring(1))

        ' Caso especial para obtener el índice de elementos dentro de arrays.
        If path.EsEquivalente(IndexKeyPath) Then Return {New JsonPath(index.ToString.ToJsonElement, Me)}

        ' Lógica principal: dividir la ruta en segmentos y navegar por cada uno.
        Dim Paths = DividePathSegments(path).ToList
        Dim segment = Paths.First
        ' Segments keep their leading '.' or '[', so they rejoin with no separator: "a[0].b" gives
        ' "a" then "[0].b".
        Dim remainingPath = Paths.Skip(1).Join(String.Empty)
        Dim CurrentResult = GetElements(segment)

        ' Usando el operador Function(i) para crear recursivamente nuevos JsonPath para cada elemento.
        Return CurrentResult.Select(Function(i) New JsonPath(i, Me)).
        SelectMany(Function(child) child.SelectPath(remainingPath, 0)).ToList
    End Function

    Private Function GetElements(segment As String) As IEnumerable(Of JsonElement)
        ' Arrays accept only bracket segments; null items are dropped.
        If Element.IsArray Then Return GetArrayItems(segment).SkipValueKindNull
        If segment = "[*]" Then
            ' "[*]" on an object yields one {key, value} object per property.
            Return Element.Properties.Select(Function(prop) New With {prop, .dic = New Dictionary(Of String, Object) From {{"key", prop.Name}, {"value", prop.Value}}}).
            Select(Function(a) a.dic.JsonSerialize.ToJsonElement)
        End If
        If Element.IsScalar AndAlso segment.EsEquivalente("Value") Then Return {Element}
        ' Caso estándar: acceso regular a una propiedad del objeto JSON.
        If Not Element.ExistsProperty(segment) Then Return {}
        Return {Element.GetProperty(segment)}.SkipValueKindNull
    End Function

    Private Function GetArrayItems(segment As String) As IEnumerable(Of JsonElement)
        If segment.StartsWith("[") = False Then Throw New NotExpectedException
        If segment.EndsWith("]") = False Then Throw New NotExpectedException
        Dim segment1 = segment.Substring(1, segment.Length - 2)
        If segment1 = "*" Then Return Element.EnumerateArray
        Dim index = segment1.ToInt
        ' An index past the end yields default(JsonElement), whose ValueKind is Undefined.
        Return {Element.EnumerateArray.Skip(index).FirstOrDefault}
    End Function

    Public Shared Function GetColumnName(path As String) As String
        If HasCustomColumnName(path) Then
            Return CustomColumnName(path)
        End If
        ' Filtra los segmentos de la ruta de propiedad que no comienzan con "[", ya que estos son relativos a arrays JSON.
        ' Utiliza "LastOrDefault" para obtener el último segmento que representa el nombre de una propiedad en el objeto JSON.
        Dim sc = DividePathSegments(path).EmptyIfNull
        ' "$.items[0].price" splits into "$", ".items", "[0]", ".price" and names the column
        ' "price"; "[0]" alone falls back to "_".
        Dim ColumnName = GetPropertyName(sc.Where(Function(s) s.StartsWith("[") = False).LastOrDefault)
        ' Si no se encuentra ningún segmento válido, utiliza "_" como nombre predeterminado.
        Return ColumnName.IfIsNull("_")
    End Function

    Public Shared Function HasCustomColumnName(path As String) As Boolean
        Return CustomColumnName(path) IsNot Nothing
    End Function

    Public Shared Function CustomColumnName(path As String) As String
        ' Only the first space-separated token is checked for a trailing colon.
        Dim ColumnName = (path?.Split(" ").First).EmptyIfNull
        If ColumnName.LastCharacter = ":" Then Return ColumnName.TrimEnd(":"c)
        Return Nothing
    End Function

    Public Shared Function GetPropertyName(segment As String) As String
        ' Se usa TrimStart para eliminar los puntos principales si el camino comienza con "$.".
        Return segment?.TrimStart("."c)
    End Function

    ' Función que divide una ruta de acceso en sus componentes.
    Private Shared Iterator Function DividePathSegments(path As String) As IEnumerable(Of String)
        Dim CurrentSegment As Text.StringBuilder = Nothing
        For Each CurrentChar As Char In path.EmptyIfNull
            ' Si el carácter actual es un delimitador (. o [) y hay un segmento acumulado, devuelve el segmento acumulado.
            If CurrentChar.IsIn(".[".ToArray) And CurrentSegment IsNot Nothing Then
                Yield CurrentSegment.ToString
                CurrentSegment = Nothing
            End If

            If CurrentSegment Is Nothing Then CurrentSegment = New Text.StringBuilder
            CurrentSegment.Append(CurrentChar)
        Next
        If CurrentSegment IsNot Nothing Then Yield CurrentSegment.ToString
    End Function

End Class
