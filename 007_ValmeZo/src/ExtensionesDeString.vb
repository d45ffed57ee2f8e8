' Extension methods, mostly on String, that the rest of the program calls for text normalization,
' identifier comparison, formatting, HTTP responses, markup, JSON, YAML, token claims and file
' locations. Many are chains of one another: NormalizarLiteral runs SepararPorMayuscula,
' SepararPorGuionesYEspacios, lowercasing, CorregirPorLemario and CapitalizeFirstLetter in that
' order, and several HTTP helpers end in the ToHttpResponseMessage overload that takes content and
' status. The only shared state is PatternDic, a concurrent cache filled by InferPattern.
' EncryptWithYamlHeader, IsEncrypted and RemoveYamlJoinAllLines agree on one text layout, and the
' location helpers resolve relative paths against the project directory of the engine's
' EtlEnvironment.
Imports System.Net
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports Sydadex.Sql
Public Module ExtensionesDeString
  ''' <summary>
  ''' Prefix that EncodeJsonFunction writes in front of the Base64 payload. DecodeJsonFunctions
  ''' finds quoted strings that start with it and drops exactly its length before decoding, so
  ''' changing the value stops previously encoded text from being decoded.
  ''' </summary>
  Const JsonFunctionConverterMark = "__JsonFunctionConverter__"

  ''' <summary>
  ''' Matches a double-quoted ISO date whose time part is exactly midnight, and group 1 holds the
  ''' bare date. SimplifyJsonDates replaces the whole match with group 1 in quotes, so a value with
  ''' any other time of day is left as it is.
  ''' </summary>
  Public Const IsoDatePattern = """(\d{4}-\d{2}-\d{2})(T00:00:00)"""

#Region "Corrección de cuerdas para formar expresiones de comparación"

  ''' <summary>
  ''' Cache from a raw pattern to the pattern InferPattern derives from it. It is only written
  ''' through GetOrAdd in InferPattern, so each distinct pattern is parsed once.
  ''' </summary>
  Private ReadOnly PatternDic As New ConcurrentDic(Of String, String)

#End Region

#Region "NormalizarLiteral"

  ''' <summary>
  ''' Normaliza un literal para facilitar las comparativas con identificadores de tablas, campos, etc
  ''' </summary>
  ''' <param name="s">Cuerda que normalizar</param>
  ''' <returns>Cuerda Resultante</returns>
  <Runtime.CompilerServices.Extension>
  Public Function NormalizarLiteral(s As String) As String
    ' Overload for callers without a culture. Accent correction then follows the current culture,
    ' so the same identifier can normalize differently under different cultures.
    Return NormalizarLiteral(s, Globalization.CultureInfo.CurrentCulture)
  End Function

  ''' <summary>
  ''' [Language Specific]<para></para>
  ''' Normaliza un literal para facilitar las comparativas con identificadores de tablas, campos, etc
  ''' </summary>
  ''' <param name="s">Cuerda que normalizar</param>
  ''' <returns>Cuerda Resultante</returns>
  <Runtime.CompilerServices.Extension>
  Public Function NormalizarLiteral(s As String, language As Globalization.CultureInfo) As String
    ' Steps run inner to outer, and the order matters: capitals are split before lowercasing,
    ' because no word boundaries remain after ToLowerInvariant. Trace "@OrderLine_id": trimming
    ' "@" gives "OrderLine_id", splitting gives "Order Line_id", underscores become spaces giving
    ' "Order Line id", lowercasing gives "order line id", each word passes through AcentuarSiToca
    ' for the culture, and only the first letter is capitalized, giving "Order line id".
    Return CapitalizeFirstLetter(CorregirPorLemario(SepararPorGuionesYEspacios(SepararPorMayuscula(s.Trim("@"c))).ToLowerInvariant, language))
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToCultureInfo(language As String) As Globalization.CultureInfo
    ' An empty or null name maps to the current culture. An unknown name makes GetCultureInfo
    ' throw, and [Try] is given the current culture as its fallback, so an invalid language falls
    ' back rather than failing.
    If language.IsNullOrEmpty Then Return Globalization.CultureInfo.CurrentCulture
    Return [Try](Function() Globalization.CultureInfo.GetCultureInfo(language), Globalization.CultureInfo.CurrentCulture)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function SepararPorGuionesYEspacios(s As String) As String
    ' Only underscores and dots turn into spaces, and hyphens are kept, so "order-line_id" becomes
    ' "order-line id".
    Return s.Replace("_", " ").Replace(".", " ")
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function CorregirPorLemario(s As String, language As Globalization.CultureInfo) As String
    ' The split is on single spaces, so a run of spaces yields empty parts that still pass through
    ' AcentuarSiToca and are rejoined, keeping the original spacing.
    Dim vw = s.Split(" ")
    Return String.Join(" ", vw.Select(Function(parte) language.AcentuarSiToca(parte)))
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function SepararPorMayuscula(s As String) As String
    ' Inserts a space in three places: after a lowercase letter followed by a capital or digit,
    ' after a capital that ends an acronym (a capital followed by a capital plus a lowercase
    ' letter), and after a digit followed by a letter. "XMLParser2Go" becomes "XML Parser 2 Go",
    ' and runs of lowercase letters or of digits are never split.
    Return Regex.Replace(s, "([a-z](?=[A-Z0-9])|[A-Z](?=[A-Z][a-z])|[0-9](?=[a-zA-Z]))", "$1 ")
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function UndoCamelCase(text As String) As String
    ' Unlike SepararPorMayuscula, this puts a space before every capital, so acronyms fall apart:
    ' "GetAPIKey" becomes " Get A P I Key". The outer whitespace is trimmed and " A P I" is the
    ' only acronym rejoined, giving "Get API Key", while "GetURL" stays "Get U R L".
    Dim result = New Text.StringBuilder
    For Each c In text
      If IsUpperCase(c) Then
        result.Append(" ")
      End If
      result.Append(c)
    Next
    Return result.ToString.TrimAllWhitespace.Replace(" A P I", " API")
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsTableNameEquivalent(tableName1 As IIdentifier, tableName2 As String)
    ' Converts the string with ToIdentifier, then compares full names exactly as the IIdentifier
    ' overload does.
    Return IsTableNameEquivalent(tableName1, tableName2.ToIdentifier)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsTableNameEquivalent(tableName1 As IIdentifier, tableName2 As IIdentifier)
    Return IsTableNameEquivalent(tableName1.FullName, tableName2.FullName)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsTableNameEquivalent(tableName1 As String, tableName2 As String)
    ' Parts are compared from the right, only over the shorter list, and ignoring case, so a
    ' missing schema or database prefix never causes a mismatch. "dbo.Customers" and "CUSTOMERS"
    ' are equivalent, while "sales.Customers" and "dbo.Customers" are not.
    If tableName1 Is Nothing OrElse tableName2 Is Nothing Then Return Nothing

    Dim vnNombre1 = tableName1.DividePorPuntosConsiderandoCorchetes().ToList
    Dim vnNombre2 = tableName2.DividePorPuntosConsiderandoCorchetes.ToList

    ' i counts from 1 to the smaller part count and Count - i indexes from the end, so i = 1
    ' compares the two last parts, which are the table names themselves.
    For i = 1 To If(vnNombre1.Count > vnNombre2.Count, vnNombre2.Count, vnNombre1.Count)
      If Not vnNombre1.ElementAt(vnNombre1.Count - i).ToUpperInvariant.Equals(vnNombre2.ElementAt(vnNombre2.Count - i).ToUpperInvariant) Then Return False
    Next
    Return True
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function QuitarNomenclaturaDeOrden(s As String) As String
    ' Removes one leading bracketed prefix. The lazy ".*?" stops at the first "]", so
    ' "[02][x]Name" becomes "[x]Name". Null input is treated as empty and returns an empty string.
    Return Regex.Replace(s.EmptyIfNull, "^\[.*?\]", String.Empty)
  End Function

#End Region

  ''' <summary>
  ''' Divide una cuerda de Argumentos que tiene $"argumentos delimitados por espacios y con argumentos compuestos entre comillas"$
  ''' </summary>
  ''' <param name="argumentsLine">$"elemento elemento "elemento complejo""$</param>
  ''' <returns>$["elemento", "elemento", "elemento complejo"]$</returns>
  <Runtime.CompilerServices.Extension>
  Public Function SplitArguments(argumentsLine As String) As List(Of String)
    ' After splitting on spaces outside quotes, empty items are dropped and every leading and
    ' trailing double quote is stripped from each item. So a line with "a", two spaces, then "b c"
    ' in quotes yields ["a", "b c"] with the quotes gone.
    Return argumentsLine.EmptyIfNull.SplitConsiderandoComillas(" ", """""").SkipEmpties.Select(Function(arg) arg.TrimStart(CType("""", Char)).TrimEnd(CType("""", Char))).ToList
  End Function

  ''' <summary>
  ''' Devuelve una lista de valores partiendo por comas o puntos y coma
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function SplitSemicolon(line As String) As IEnumerable(Of String)
    ' The separator is chosen for the whole line. Once any comma appears, semicolons stay inside
    ' items, so "a;b,c" gives ["a;b", "c"]. Items are not trimmed.
    If line.Contains(",") Then
      Return line.Split(",")
    Else
      Return line.Split(";")
    End If
  End Function

  ''' <summary>
  ''' Convierte una frase a notación título.$[Ej: de 'la casa verde' a 'La Casa Verde}$
  ''' </summary>
  ''' <param name="text">Cuerda que tener en cuenta para realizar la transformación</param>
  ''' <returns>Texto convertido</returns>
  ''' <remarks>Utiliza la cultura actual</remarks>
  <Runtime.CompilerServices.Extension>
  Public Function ToTitleCase(text As String) As String
    ' Spaces are collapsed first so the title-cased result has single spaces. TextInfo.ToTitleCase
    ' leaves words written entirely in capitals unchanged, so "la casa API" becomes "La Casa API".
    text = RemoveDoubleSpaces(text)
    Return Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(text)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function Words(text As String) As IEnumerable(Of String)
    ' The text is first passed through EnUnaLinea and repeated spaces are collapsed, so splitting
    ' on one space yields no empty entries between words.
    Return RemoveDoubleSpaces(text.EnUnaLinea).Split(" ")
  End Function

  ''' <summary>
  ''' Reverses String.Format by returning the values that filled the {0}, {1}, ... tokens of format
  ''' inside data. Trace format "Sales-{0}.csv" with data "Sales-North.csv": escaping gives
  ''' "Sales-\{0}\.csv", unescaping the brace gives "Sales-{0}\.csv", anchoring gives
  ''' "^Sales-{0}\.csv$", the token becomes "(?'group0'.*)", and the match returns ["North"]. Each
  ''' group is greedy, so with adjacent tokens the earlier one takes as much as it can.
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function UnFormat(data As String, format As String, Optional isFullStringPattern As Boolean = True) As String()
    Dim groupPos As Integer = 0

    ' Regex.Escape escapes "{" but not "}". Replacing "\{" with "{" therefore turns escaped tokens
    ' back into plain "{n}" for the replacement loop below.
    format = Regex.Escape(format).Replace("\{", "{").TrimStart(CType("^", Char))

    ' With full-string matching the pattern is anchored at both ends. An escaped literal "\$" at
    ' the end is kept and an anchor is added after it; otherwise trailing "$" characters are
    ' replaced by a single anchor.
    If isFullStringPattern Then
      format = "^" & format
      If format.EndsWith("\$") Then
        format &= "$"
      Else
        format = format.TrimEnd(CType("$", Char)) & "$"
      End If
    End If

    groupPos = 0
    ' Tokens are numbered from 0 upwards, and the loop stops at the first missing number. In
    ' "{0}-{2}" only {0} becomes a group, and "{2}" stays in the pattern as literal text.
    Do
      Dim groupToken = $"{{{groupPos}}}"
      If Not format.Contains(groupToken) Then Exit Do
      format = format.Replace(groupToken, $"(?'group{groupPos}'.*)")
      groupPos += 1
    Loop
    Dim regexOptions As New Text.RegularExpressions.RegexOptions

    Dim values = New Text.RegularExpressions.Regex(format, regexOptions).Match(data)
    ' Groups.Count includes group 0, the whole match, hence the - 1. When the compiled regex has a
    ' different number of groups than tokens replaced, an empty array is returned.
    If groupPos <> values.Groups.Count - 1 Then Return {}

    Dim result(groupPos - 1) As String
    For i = 0 To groupPos - 1
      result(i) = values.Groups($"group{i}").Value
    Next

    Return result
  End Function
#Region "Respuesta Web"

  <Runtime.CompilerServices.Extension>
  Public Function ToJsonTextResponse(txt As String, Optional status As Net.HttpStatusCode = Net.HttpStatusCode.OK) As Http.HttpResponseMessage
    ' Sends a UTF-8 JSON body with status 200 by default.
    Return New Http.HttpResponseMessage With {.Content = txt.ToStringContent(MimeType.Json, Text.Encoding.UTF8), .StatusCode = status}
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToTextResponse(txt As String, Optional status As Net.HttpStatusCode = Net.HttpStatusCode.Accepted) As Http.HttpResponseMessage
    ' The default status here is 202 Accepted, not 200 as in ToJsonTextResponse.
    Return New Http.HttpResponseMessage With {.Content = txt.ToStringContent(MimeType.Text, Text.Encoding.UTF8), .StatusCode = status}
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToXmlResponseMessage(xml As String, Optional encoding As Text.Encoding = Nothing) As Http.HttpResponseMessage
    ' A null encoding leaves StringContent to its UTF-8 default. No status is set, so the
    ' HttpResponseMessage keeps its default of 200 OK.
    Dim rm = New Http.StringContent(xml, encoding, MimeType.Xml.DescriptionAttribute)
    Return New Http.HttpResponseMessage With {.Content = rm}
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function SoloLetrasSinAcentos(s As String) As String
    ' Lowercases and strips accents before filtering, so only the listed letters survive. Digits,
    ' spaces and punctuation are dropped, and ç and ñ are kept only if RemoveAccents leaves them.
    Const letrasValidas = "abcçdefghijklmnñopqrstuvwxyz"
    s = s.ToLowerInvariant.RemoveAccents
    Return New String(s.ToCharArray.Where(Function(c) letrasValidas.Contains(c)).ToArray)
  End Function

  ''' <summary>
  ''' Determina si una cuerda de búsqueda ('x*.w??') concuerda con el patron de busqueda de otra cuerda  ('x*.w**')  
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function MatchWildCards(input As String, patterns As String) As Boolean
    ' The pattern list is comma-separated. Each entry is trimmed, and blank entries are dropped
    ' before matching.
    Dim vcPatterns = patterns.EmptyIfNull.Split(",").Where(Function(s) s.Trim <> String.Empty).Select(Function(s) s.Trim).ToList
    Return input.MatchWildCards(vcPatterns)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function MatchWildCards(input As String, patterns As IEnumerable(Of String)) As Boolean
    ' No patterns means "*", which matches everything. Patterns are tried in reverse, so the last
    ' matching pattern in the list decides, and a leading "!" turns a match into a rejection. With
    ' "*.sql,!temp*", the input "TEMP1.SQL" meets "!temp*" first and gives False, while "a.sql"
    ' skips it and matches "*.sql", giving True. When nothing matches, FirstOrDefault yields
    ' False. Both sides are upper-cased, so matching ignores case.
    If patterns.IsNullOrEmpty Then patterns = {"*"}

    Dim vc = patterns.Reverse.Select(Function(wild) (wild, pattern:=wild.TrimStart("!"c).ToUpperInvariant)).
      Where(Function(item) MatchWildCard(input.ToUpperInvariant, item.pattern))

    Return vc.Select(Function(item) Not item.wild.StartsWith("!")).FirstOrDefault
  End Function

  ''' <summary>
  ''' Recursive matcher. A "?" consumes one character at whichever end it sits on. A "*" at either
  ''' end tries both matching nothing and swallowing one more input character. Any other leading
  ''' character must equal the input's first character, so wildcards in the middle are handled once
  ''' the characters before them have been consumed. An empty input matches only a pattern made of
  ''' asterisks, and an empty pattern matches only an empty input.
  ''' </summary>
  Private Function MatchWildCard(input As String, pattern As String) As Boolean
    If String.Compare(pattern, input) = 0 Then Return True
    If String.IsNullOrEmpty(input) Then Return String.IsNullOrEmpty(pattern.Trim("*"c))
    If pattern.Length = 0 Then Return False

    If pattern.StartsWith("?") Then
      Return MatchWildCard(input.Substring(1), pattern.Substring(1))
    ElseIf pattern.EndsWith("?") Then
      Return MatchWildCard(input.Substring(0, input.Length - 1), pattern.Substring(0, pattern.Length - 1))
    ElseIf pattern.StartsWith("*") Then
      Return MatchWildCard(input, pattern.Substring(1)) OrElse
              MatchWildCard(input.Substring(1), pattern)
    ElseIf pattern.EndsWith("*") Then
      Return MatchWildCard(input, pattern.Substring(0, pattern.Length - 1)) OrElse
              MatchWildCard(input.Substring(0, input.Length - 1), pattern)
    Else
      If pattern.Left(1) = input.Left(1) Then
        Return MatchWildCard(input.Substring(1), pattern.Substring(1))
      Else
        Return False
      End If
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TryUnzip(cadena As String) As String
    ' Returns the input unchanged when UnZip throws, so plain text passes through. UnzipSecure
    ' below has no fallback and lets the exception reach the caller.
    Return [Try](Function() cadena.UnZip, cadena)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function UnzipSecure(cadena As String) As String
    Return cadena.UnZip
  End Function

  ''' <summary>Aplica un formato de cuerda a un objeto y lo devuelve como una cuerda (string.format(pattern, obj)</summary>
  <Runtime.CompilerServices.Extension>
  Public Function ApplyFormatTo(pattern As String, obj As Object) As String
    ' Null and DBNull become an empty string, and Booleans always go through SydadexSerialize
    ' whatever the pattern is.
    If obj Is Nothing OrElse obj Is DBNull.Value Then Return String.Empty

    If TypeOf obj Is Boolean Then
      Return CType(obj, Boolean).SydadexSerialize
    End If

    ' With no pattern, a Date gets "G" when it has a time part or "d" otherwise, and the method
    ' recurses. Neither format contains braces, so the recursive call reaches the Date branch and
    ' uses ToString with that standard format. Other types use their DefaultStringFormat when one
    ' is defined.
    If pattern Is Nothing And TypeOf obj Is Date Then Return ApplyFormatTo(RecommendedStringFormat(CType(obj, Date)), obj)
    If pattern Is Nothing AndAlso obj.GetType.DefaultStringFormat().NullIfEmpty IsNot Nothing Then Return ApplyFormatTo(obj.GetType.DefaultStringFormat, obj)
    If pattern.IsNullOrEmpty Then Return obj.ToString
    ' A composite pattern with unescaped braces goes to String.Format, so "{0:N2}" with 3.14159
    ' gives "3.14" in the current culture.
    If IsPattern(pattern) Then Return String.Format(pattern, obj)
    ' A bare format such as "N2" is applied through ToString after the value is converted to
    ' Double, so it works on any numeric type. Dates and TimeSpans get the same treatment through
    ' their own ToString, and everything else falls back to plain ToString.
    If obj.GetType.IsNumericType Then Return CDbl(obj).ToString(pattern)
    If TypeOf obj Is Date Then Return CDate(obj).ToString(pattern)
    If TypeOf obj Is TimeSpan Then
      Dim timeElapsed As TimeSpan = CType(obj, TimeSpan)
      Return timeElapsed.ToString(pattern)
    End If

    Return obj.ToString
  End Function

  ''' <summary>
  ''' Convierte el formato guardado en "columnas" a otro fichero de formatos cuando se escribe a DBX
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function DisplayFormatToFormatPattern(stringFormat As String) As String
    ' Turns a bare display format into a composite pattern: "N2" becomes "{0:N2}", and an empty
    ' format becomes "{0}". The doubled braces in the format string produce literal braces.
    If stringFormat.IsNullOrEmpty Then Return "{0}"
    Return String.Format("{{0:{0}}}", stringFormat)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsPattern(pattern As String) As Boolean
    ' Doubled braces are escapes, so they are removed before the check. "{0:N2}" is a pattern,
    ' while "N2" and "{{x}}" are not.
    Return pattern.Replace("{{", String.Empty).Contains("{") AndAlso pattern.Replace("}}", String.Empty).Contains("}")
  End Function

#Region "EncodeDecode"

  ''' <summary>
  ''' Devuelve una cadena de tipo URI Escapada<para></para>
  ''' </summary>
  ''' <param name="uri">cadena que se quiere Uri Escapar</param>
  <Runtime.CompilerServices.Extension>
  Public Function EscapeUrlDataString(uri As String) As String
    ' EscapeDataString also encodes "/", which is why UrlPathEncode splits the path first and
    ' escapes each segment on its own.
    Return System.Uri.EscapeDataString(uri)
  End Function

  ''' <summary>
  ''' Devuelve la cadena en formato de Ruta de Dirección URI, Lo que hace el EscapeUriString pero con generando barras inclinadas a la derecha en lugar de a la izquierda
  ''' </summary>
  ''' <param name="uri">cadena que se quiere escapar</param>
  ''' <returns>la cadena legible para MVC</returns>
  <Runtime.CompilerServices.Extension>
  Public Function UrlPathEncode(uri As String) As String
    ' Segments are escaped separately and rejoined with forward slashes, so "a b/c&d" becomes
    ' "a%20b/c%26d".
    Return uri.SplitSlashes().Select(Function(part) part.EscapeUrlDataString).Join("/")
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function UrlDecode(cadena As String) As String
    ' WebUtility.UrlDecode also turns "+" into a space, so it undoes UrlQueryParameterEncode as
    ' well as percent escapes.
    Dim decoded = Net.WebUtility.UrlDecode(cadena)
    Return decoded
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function HtmlDecode(texto As String) As String
    Return Net.WebUtility.HtmlDecode(texto)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function HtmlEncode(texto As String) As String
    ' Each line is encoded separately and the lines are joined with "<br/>", so line breaks
    ' survive when the result is rendered as HTML.
    Dim v = texto.Lines.Select(AddressOf HtmlEncodeLine)
    Return String.Join("<br/>", v)
  End Function

  Private Function HtmlEncodeLine(texto As String) As String
    texto = Net.WebUtility.HtmlEncode(texto)

    Dim sb = New Text.StringBuilder
    ' Whitespace before the first visible character is written as &#160;, because browsers
    ' collapse runs of ordinary spaces; later whitespace stays plain. Every character not above 32
    ' except tab, control characters included, comes out as a space.
    Dim mantenerComienzoLinea As Boolean = True

    For Each c In texto
      Select Case c.Ascii
        Case Is > 32, 9
          sb.Append(c)
          mantenerComienzoLinea = False
        Case Else
          If mantenerComienzoLinea Then
            sb.Append("&#160;") ' This is a good way to represent spaces in HTML < It's worth it
          Else
            sb.Append(" ") ' Normal space
          End If
      End Select
    Next
    Return sb.ToString
  End Function

#End Region

#Region "Obtener identificador en una posición dada"

  ''' <summary>
  ''' Returns True when pos lies inside a bracketed name. It finds the nearest "[" at or before pos,
  ''' then the first "]" after it, and counts the position as inside when that "]" is at or after
  ''' pos. In "a [b c] d", position 5 ("c") is inside and position 8 ("d") is not. pos must be below
  ''' the text length because of the Substring call.
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function PosicionEntreCorchetes(texto As String, pos As Integer) As Boolean
    Dim inicio = texto.Substring(0, pos + 1).LastIndexOf("[")
    If inicio >= 0 AndAlso inicio <= pos Then
      Dim fin = texto.Substring(inicio, texto.Length - inicio).IndexOf("]")
      Return fin >= 0 AndAlso fin + inicio >= pos
    End If
    Return False
  End Function

  ''' <summary>
  ''' Escribe el identificador que hay en la posición indicada
  ''' </summary>
  ''' <param name="texto">Cuerda que buscar</param>
  ''' <param name="pos">Posición que tener en cuenta</param>
  ''' <returns>Identificador completo leido.</returns>
  <Runtime.CompilerServices.Extension>
  Public Function IdentificadorEnLaPosicion(texto As String, pos As Integer) As String

    If texto.Length > pos AndAlso pos >= 0 Then
      Dim izq As String = texto(pos)
      Dim der As String = String.Empty
      ' derechaComplejo and izquierdaComplejo say whether the right and left walks may cross stop
      ' characters such as spaces. A "[" at pos has nothing open to its left and a "]" at pos has
      ' nothing open to its right, so the matching flag is cleared.
      Dim derechaComplejo = PosicionEntreCorchetes(texto, pos)
      Dim izquierdaComplejo = derechaComplejo AndAlso izq <> "["
      derechaComplejo = derechaComplejo AndAlso izq <> "]"


      Dim caracteresDeParada = "[]{}(),;:'¿?/\""'|!¡·#~&¬=+^* ".ToCharArray.Concat({vbTab, vbCr}).ToArray

      ' A stop character outside brackets is returned on its own, so a cursor on a comma or space
      ' yields just that character.
      If caracteresDeParada.Contains(texto(pos)) AndAlso Not derechaComplejo AndAlso Not izquierdaComplejo Then
        Return texto(pos)
      End If

      ' Walks left from pos. Inside brackets, spaces are accepted until the opening "[" is added;
      ' outside, the walk stops at the first stop character. In "SELECT [Order Id] FROM" with pos
      ' on "I", the left walk gives "[Order I", the right walk adds "d]", and the result is
      ' "[Order Id]".
      If pos > 0 Then
        For i = pos - 1 To 0 Step -1
          Dim letra = texto(i)
          If CStr(letra) = "[" AndAlso (izquierdaComplejo) Then
            izq = CStr(letra) & izq
            izquierdaComplejo = False
          ElseIf CStr(letra) = "]" Then
            If texto(i + 1) = "[" Then
              Exit For
            End If
            izq = LeerPalabraEncorchetadaEn(texto, i) & izq
            i = pos - (izq.Length - 1)
          Else
            If caracteresDeParada.Contains(letra) AndAlso Not izquierdaComplejo Then
              Exit For
            End If
            izq = CStr(letra) & izq
          End If
        Next
      End If

      ' The right walk mirrors the left one. A "[" starts a bracketed word that is read in one
      ' piece, i is moved to the end of what was appended, and "][" adjacency ends the walk.
      For i = pos + 1 To texto.Length - 1
        Dim letra = texto(i)
        If CStr(letra) = "]" AndAlso derechaComplejo Then
          der = der & CStr(letra)
          derechaComplejo = False
        ElseIf CStr(letra) = "[" Then
          If texto(i - 1) = "]" Then
            Exit For
          End If
          der = der & LeerPalabraEncorchetadaEn(texto, i)
          i = pos + der.Length

        Else
          If caracteresDeParada.Contains(letra) AndAlso Not derechaComplejo Then
            Exit For
          End If
          der = der & CStr(letra)
        End If
      Next

      Return izq & der
    Else
      ' Out-of-range positions, including negative ones, return an empty string.
      Return String.Empty
    End If
  End Function

  ''' <summary>
  ''' From a "]", reads leftwards up to and including the matching "["; from a "[", reads rightwards
  ''' up to and including the "]". Nested brackets are read by recursion, and i is moved past them.
  ''' Any other character is returned alone, and an unclosed bracket reads to the edge of the text.
  ''' </summary>
  Private Function LeerPalabraEncorchetadaEn(texto As String, pos As Integer) As String
    Dim result As String = texto(pos)
    If CStr(result) = "]" AndAlso pos > 0 Then
      For i = pos - 1 To 0 Step -1
        Dim letra = texto(i)
        If CStr(letra) = "]" Then
          result = LeerPalabraEncorchetadaEn(texto, i) & result
          i = pos - result.Length - 1
        Else
          result = CStr(letra) & result
        End If
        If CStr(letra) = "[" Then
          Exit For
        End If
      Next
    ElseIf result = "[" Then
      For i = pos + 1 To texto.Length - 1
        Dim letra = texto(i)
        If CStr(letra) = "[" Then
          result &= LeerPalabraEncorchetadaEn(texto, i)
          i = pos + result.Length - 1
        Else
          result &= letra
        End If
        If CStr(letra) = "]" Then
          Exit For
        End If
      Next
    End If

    Return result
  End Function

#End Region

  ''' <summary>$Convierte múltiples espacios en uno sólo$</summary>
  <Runtime.CompilerServices.Extension>
  Public Function RemoveDoubleSpaces(text As String) As String
    ' Splitting on single spaces and skipping empty parts also trims the ends, so "  a   b "
    ' becomes "a b". Tabs and line breaks are not touched.
    Return text.Split(" ").SkipEmpties.Join(" ")
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToValidFilenameWithDate(nameWithoutExtension As String, fileDate As Date, extension As String) As String
    ' The name part is cleaned by ToValidFilename and followed by the date text from ToYYYYMMDD.
    ' The extension is used as given.
    Return $"{nameWithoutExtension.ToValidFilename} {fileDate.ToYYYYMMDD}.{extension}"
  End Function
  <Runtime.CompilerServices.Extension>
  Public Function ToValidFilename(nameWithoutExtension As String) As String
    ' "?" and "¿" are removed. ":\" is replaced before "\" and ":" so a drive prefix becomes one
    ' space, then slashes and colons become spaces, and dots become commas so no extra extension
    ' appears. The result is trimmed and its spaces collapsed, so "Report: Q1/Q2 v1.2?" becomes
    ' "Report Q1 Q2 v1,2", provided RemoveNotNormalChars keeps those characters.
    Return nameWithoutExtension.RemoveNotNormalChars.Replace("?", String.Empty).Replace("¿", String.Empty).Replace(":\", " ").Replace("\", " ").Replace("/", " ").Replace(":", " ").Replace(".", ",").Trim.RemoveDoubleSpaces
  End Function
  <Runtime.CompilerServices.Extension>
  Public Function CommentSql(cadena As String) As String
    ' Prefixes every line with "-- " through Tabulado, which also trims trailing blanks on each
    ' line.
    Return cadena.Tabulado("-- ")
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ApplyReplacements(cadena As String, replacements As IEnumerable(Of IReplacement)) As String
    Return cadena.Replace(replacements.EmptyIfNull)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TryToStatements(renreVo As String) As IEnumerable(Of IStatement)
    ' Parsing errors yield Nothing instead of an exception.
    Return [Try](Function() renreVo.ToStatements, Nothing)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function DistinctCaseInsensitive(values As IEnumerable(Of String)) As IEnumerable(Of String)
    Return values.Distinct(New StringEqualityComparer)
  End Function

  ''' <summary>
  ''' Elimina los trozos de XML no imprimibles según normativa XML, que a veces son _Escape sequence_ que no van bien
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function CleanInvalidXmlChars(text As String) As String
    If text Is Nothing Then Return Nothing
    Dim pat = ToChar(2) & ToChar(3)
    Return text.Supress(pat)
  End Function

  ''' <summary>Determina si una cuerda de código SQL es nula o vacía respecto de la funcionalidad¿</summary>
  <Runtime.CompilerServices.Extension>
  Public Function IsEmptyCode(Code As String) As Boolean
    ' Returns True for an empty string or one made only of blank lines; any line with a
    ' non-whitespace character makes it False. Code must not be Nothing, since StringReader
    ' rejects null.
    Dim sr As New IO.StringReader(Code)
    Dim line = sr.ReadLine
    While line IsNot Nothing
      If line.Trim <> String.Empty Then Return False
      line = sr.ReadLine
    End While
    Return True
  End Function

  ''' <summary>Convierte una cuerda a un número entero. Si explota, lo convierte a cero</summary>
  <Runtime.CompilerServices.Extension>
  Public Function TryToInt(num As String) As Integer
    ' Uses VB conversion rules, so a decimal string such as "3.5" is rounded to 4 rather than
    ' rejected. Non-numeric text makes the conversion throw, and that is turned into 0.
    Try
      Return CType(num, Integer)
    Catch ex As Exception
      Return 0
    End Try
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToInt(num As String) As Integer
    ' Only Nothing is turned into 0. Unlike TryToInt, invalid text still throws.
    If num Is Nothing Then Return 0
    Return CType(num, Integer)
  End Function

  ''' <summary>
  ''' Devuelve el texto especificado de una plantilla MarkDown con la cabecera en Yaml añadida al principio
  ''' </summary>
  ''' <param name="content">Contenido markdown (con o sin Head YAML)</param>
  ''' <param name="yaml">Cabecera Yaml (Subtittle, etc)</param>
  <Runtime.CompilerServices.Extension>
  Public Function AddYamlHeader(content As String, yaml As String) As String
    ' With a header, the layout is "---", the yaml with trailing whitespace trimmed, "---", a
    ' blank line, then the content. With no header, the content is returned with null turned into
    ' an empty string.
    If Not yaml.IsNullOrEmpty Then
      Dim sb = New Text.StringBuilder
      sb.AppendLine("---")
      sb.AppendLine(yaml.TrimEndWhitespaces)
      sb.AppendLine("---")
      sb.AppendLine()
      sb.Append(content.EmptyIfNull)
      Return sb.ToString
    Else
      Return content.EmptyIfNull
    End If
  End Function

  ''' <summary>
  ''' Devuelve un objeto Uri con las verificaciones de validez y seguridad ya implementadas<para></para>
  ''' Tiene que ser necesariamente un uri absoluto
  ''' (En el caso de que Absolute_Uri no sea válido, se devuelve Nothing)
  ''' </summary>
  ''' <param name="absoluteUri">cadena que se quiere pasar a Uri</param>
  ''' <returns>Un uri a partir de "absoluteUri"</returns>
  <Runtime.CompilerServices.Extension>
  Public Function TryToAbsoluteUri(absoluteUri As String) As Uri
    Try
      ' Any exception from ToAbsoluteUri, such as one caused by a relative path, gives Nothing.
      ' ToFileLocation relies on this to tell absolute addresses from project-relative paths.
      Return absoluteUri.ToAbsoluteUri
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToPathString(path As String) As PathString
    ' Null becomes an empty PathString. A non-empty value must start with "/", since PathString
    ' rejects anything else.
    Return New PathString(path.EmptyIfNull)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsNumericString(item As String) As Boolean
    Dim doubleValue As Double = Nothing
    ' Double.TryParse uses the current culture, so "1,5" counts as numeric where the comma is the
    ' decimal separator.
    Return Double.TryParse(item, doubleValue)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsIntegerString(item As String) As Boolean
    Dim integerValue As Integer = Nothing
    ' Only whole numbers in Integer range pass, so "1.0" and "3000000000" return False.
    Return Integer.TryParse(item, integerValue)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToHtmlClipboardFormat(text As String, style As String) As String
    ' The style text goes into the head as given, so callers pass complete style markup. The body
    ' content sits directly between "<body>" and "</body>" with no line breaks, and the whole page
    ' is then converted by HtmlToClipboardFormat.
    Dim sb = New Text.StringBuilder
    sb.AppendLine("<html>")
    sb.AppendLine()
    sb.AppendLine("<head>")
    If Not style.IsNullOrEmpty Then sb.AppendLine(style.TrimEndWhitespaces())
    sb.AppendLine("</head>")
    sb.AppendLine()
    sb.Append("<body>")
    sb.Append(text.TrimEndWhitespaces())
    sb.AppendLine("</body>")
    sb.AppendLine()
    sb.AppendLine("</html>")

    Return HtmlToClipboardFormat(sb.ToString)
  End Function

  ''' <summary>
  ''' Convierte la cuerda de parámetro, con un formato (opcional) HTML, a una cuerda lista 
  ''' para ser inyectada en el Portapapeles de Windows ( Ctrl+C Ctrl+V )
  ''' </summary>
  ''' <param name="html">Cuerda Html que se quiere inyectar en el portapapeles</param>
  <Runtime.CompilerServices.Extension>
  Public Function HtmlToClipboardFormat(html As String) As String
    ' Builds the clipboard HTML format: a header of byte offsets followed by the HTML, with
    ' StartFragment and EndFragment comments around the part to paste. Offsets are counted in
    ' UTF-8 bytes because the format measures positions in bytes, not characters.
    html = html.Trim

    ' Add header if needed
    If html.IndexOf("<!--StartFragment-->", StringComparison.OrdinalIgnoreCase) < 0 Then
      ' Add StartFragment and EndFragment tags
      Dim ixStartBody As Integer = html.IndexOf("<body", StringComparison.OrdinalIgnoreCase)
      Dim ixEndBody As Integer = html.LastIndexOf("</body>", StringComparison.OrdinalIgnoreCase)
      If ixStartBody >= 0 AndAlso ixEndBody >= 0 Then
        ' Insert content inside body tags
        Dim ixEndBodyTag As Integer = html.IndexOf(">"c, ixStartBody) + 1
        ' The end marker is inserted first because it lies after the body start. Inserting the
        ' start marker first would shift ixEndBody and put the end marker in the wrong place.
        html = html.Insert(ixEndBody, "<!--EndFragment-->" & vbCrLf)
        html = html.Insert(ixEndBodyTag, vbCrLf & "<!--StartFragment-->")
      Else
        ' Insert content without HTML or body tags
        html = $"{"<!--StartFragment-->"}{html}{"<!--EndFragment-->"}"
      End If
    End If

    Dim startFragTag As String, endFragTag As String, startFragment As String
    ' The HTML is cut into three pieces: everything up to and including the start marker, the
    ' fragment itself, and everything from the end marker on. Each piece is appended as its own
    ' line below, so offsets can be measured between them.
    Dim startFragTagIx As Integer = html.IndexOf("<!--StartFragment-->", StringComparison.OrdinalIgnoreCase)
    Dim endFragTagIx As Integer = html.IndexOf("<!--EndFragment-->", StringComparison.OrdinalIgnoreCase)

    startFragTag = html.Substring(0, startFragTagIx + "<!--StartFragment-->".Length)
    startFragment = html.Substring(startFragTagIx + "<!--StartFragment-->".Length, endFragTagIx - (startFragTagIx + "<!--StartFragment-->".Length))
    endFragTag = html.Substring(endFragTagIx)

    ' Building clipboard-string and calculating byte positions
    Dim bld1 = New Text.StringBuilder
    bld1.AppendLine("Version:1.0")
    ' Each placeholder "<<<<<<<N" is eight characters and is later replaced by a number padded to
    ' eight characters. The header therefore keeps its length, and offsets measured before the
    ' replacement stay valid. The selection fields reuse placeholder 3, so both point at the
    ' fragment start.
    bld1.AppendLine("StartHTML:<<<<<<<1")
    bld1.AppendLine("EndHTML:<<<<<<<2")
    bld1.AppendLine("StartFragment:<<<<<<<3")
    bld1.AppendLine("EndFragment:<<<<<<<4")
    bld1.AppendLine("StartSelection:<<<<<<<3")
    bld1.AppendLine("EndSelection:<<<<<<<3")

    Dim bld2 = New Text.StringBuilder
    bld2.AppendLine(bld1.ToString())
    ' Offsets are UTF-8 byte counts of everything written so far. The header plus a blank line
    ' gives StartHTML, adding the start-marker piece gives StartFragment, adding the fragment
    ' gives EndFragment, and adding the last piece gives EndHTML.
    Dim preStartFragmentLength As Integer = Text.Encoding.UTF8.GetByteCount(bld2.ToString())
    bld2.AppendLine(startFragTag)
    Dim preEndFragmentLength As Integer = Text.Encoding.UTF8.GetByteCount(bld2.ToString())
    bld2.AppendLine(startFragment)
    Dim postFragmentLength As Integer = Text.Encoding.UTF8.GetByteCount(bld2.ToString())
    bld2.AppendLine(endFragTag)
    Dim endHtmlLength As Integer = Text.Encoding.UTF8.GetByteCount(bld2.ToString())

    ' Update HTML with fragment and HTML byte sizes
    bld2.Replace("<<<<<<<1", String.Format("{0,8}", preStartFragmentLength))
    bld2.Replace("<<<<<<<2", String.Format("{0,8}", endHtmlLength))
    bld2.Replace("<<<<<<<3", String.Format("{0,8}", preEndFragmentLength))
    bld2.Replace("<<<<<<<4", String.Format("{0,8}", postFragmentLength))

    Return bld2.ToString
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToFileExtension(fileExtensionWithDot As String) As FileExtensions
    ' Makes three passes in order of priority, each over all enum values: the enum name against
    ' the dot-stripped input, then DefaultExtension against the input exactly as given, then any
    ' of the value's Extensions by EsEquivalente. The first hit wins, so enum order breaks ties.
    ' Null, empty or unmatched input gives Unknown.
    If Not fileExtensionWithDot.IsNullOrEmpty Then
      For Each e As FileExtensions In [Enum].GetValues(GetType(FileExtensions))
        If fileExtensionWithDot.TrimStart(".").EsIgualA(e.ToString) Then Return e
      Next
      For Each e As FileExtensions In [Enum].GetValues(GetType(FileExtensions))
        If e.DefaultExtension = fileExtensionWithDot Then Return e
      Next
      For Each e As FileExtensions In [Enum].GetValues(GetType(FileExtensions))
        For Each ext In e.Extensions
          If ext.EsEquivalente(fileExtensionWithDot) Then Return e
        Next
      Next
    End If
    Return FileExtensions.Unknown
  End Function

  ''' <summary>
  ''' Devuelve una lista de todas las partes del path, sin alterar
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function PathPartsNotNull(path As String) As IEnumerable(Of String)
    ' Empty parts, such as those from doubled or trailing separators, are left out.
    Return path.PathParts.Where(Function(part) Not part.IsNullOrEmpty).ToList
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function GetFileExtensionFromFileName(fileName As String) As FileExtensions
    ' Only the last path segment is examined, after web slashes are replaced by window slashes. A
    ' segment without a dot gives Unknown; otherwise only the text after the last dot is mapped,
    ' so "archive.tar.gz" is looked up as "gz".
    Dim name = fileName.EmptyIfNull().ReplaceWebSlashesForWindowSlashes().SplitSlashes().Last
    If Not name.Contains(".") Then
      Return FileExtensions.Unknown
    Else
      Return name.Split(".").Last.ToFileExtension
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToEmoji(hexString As String) As String
    ' The hex text is turned into bytes and those bytes are decoded as UTF-8, so the text must
    ' spell a complete UTF-8 sequence.
    Return Text.Encoding.UTF8.GetString(hexString.ToByteArray)
  End Function

  ''' <summary>
  ''' Si la longitud del texto es mayor de maxLength, se añadde un overflow de maxLength caracteres
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function TrimLength(text As String, maxLength As Integer) As String
    ' The ellipsis is added on top of maxLength characters, so the result can be up to maxLength +
    ' 3 long: "abcdef" with 3 gives "abc...".
    If text.Length > maxLength Then
      Return text.Substring(0, maxLength) & "..."
    Else
      Return text
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function Underlined(text As String) As String
    ' The underline has one dash per character of text and is separated from it by CRLF.
    Return text & vbCrLf & New String("-", text.Length)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function EmptyLine(text As String, Optional lines As Integer = 1) As String
    Dim result = New Text.StringBuilder
    result.Append(text.TrimEndWhitespaces)
    ' The end of the text is trimmed first, then one line break is appended per element of
    ' lines.Range(0), so existing trailing blank lines do not add to the count.
    For Each item In lines.Range(0)
      result.AppendLine()
    Next
    Return result.ToString
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function StartsWith(txt As String, starts As IEnumerable(Of String)) As Boolean
    ' Returns True when any prefix matches; an empty prefix list gives False.
    Return Not starts.Where(Function(v) txt.StartsWith(v)).IsEmpty
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function EndsWith(txt As String, values As IEnumerable(Of String)) As Boolean
    ' Returns True when any suffix matches; an empty list gives False.
    Return Not values.Where(Function(v) txt.EndsWith(v)).IsEmpty
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsValidXML(xml As String) As Boolean
    ' The text is wrapped in a root element before parsing, so several top-level elements, or
    ' plain text such as "abc", count as valid. Only text that fails to parse gives False.
    Return xml.TryToXElements IsNot Nothing
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TryToXElements(xml As String) As IEnumerable(Of XElement)
    Return [Try](Function() ToXElements(xml), Nothing)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToXElements(xml As String) As IEnumerable(Of XElement)
    ' Wrapping in "<root>" lets a fragment with many top-level elements parse. The wrapper's
    ' elements are returned, and plain text yields an empty sequence.
    Return String.Format("<root>{0}</root>", xml).ToXDocument.Root.Elements
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToXElement(xml As String) As XElement
    ' Unlike ToXElements, this requires exactly one root element and throws otherwise.
    Return XElement.Parse(xml)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TryToXElement(xml As String) As XElement
    Try
      Return xml.ToXElement
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToXDocument(xml As String) As XDocument
    Return XDocument.Parse(xml)
  End Function

  ''' <summary>
  ''' Repara aquellos Scripts de Javascript cuyo código incluye caracteres _casables_ como '>'
  ''' </summary>
  ''' <param name="item">Scripts a reparar</param>
  <Runtime.CompilerServices.Extension>
  Public Sub FixScripts(item As XElement)
    ' ToList takes a snapshot because the loop removes elements from the tree; enumerating the
    ' live descendants while removing would lose elements. Only scripts without attributes are
    ' rewritten. The XScript node is added right after the old element before that element is
    ' removed, so its position in the document is kept.
    For Each e In item.DescendantsNamed("script").ToList
      If e.Attributes.Count = 0 AndAlso e.Value IsNot Nothing Then
        Dim code = New XScript(e.Value)
        e.AddAfterSelf(code)
        e.Remove()
      End If
    Next
  End Sub

  <Runtime.CompilerServices.Extension>
  Public Function RemoveCurlyBrackets(text As String) As String
    ' Only one outer brace pair is removed, and only when both braces are present after trimming.
    ' "{ a }" becomes " a ", with the inner spaces kept.
    text = text.TrimAllWhitespace
    If text.StartsWith("{") And text.EndsWith("}") Then text = text.Substring(1, text.Length - 2)

    Return text
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToJavascriptCommentTitle(title As String) As String
    Dim sb = New Text.StringBuilder

    sb.AppendLine()
    ' Every line of the framed title from ToCommentTitle gets a "// " prefix, including its
    ' leading blank lines.
    sb.AppendLine(ToCommentTitle(title).Tabulado("// "))
    sb.AppendLine()
    sb.AppendLine()

    Return sb.ToString
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToCommentTitle(title As String) As String
    ' The rules match the decorated title's length. "Init" becomes "-- Init --", ten characters
    ' between two lines of ten dashes, preceded by three blank lines and followed by one.
    title = "-- " & title & " --"

    Dim sb = New Text.StringBuilder
    sb.AppendLine()
    sb.AppendLine()
    sb.AppendLine()

    sb.AppendLine(New String("-", title.Length))
    sb.AppendLine(title)
    sb.AppendLine(New String("-", title.Length))
    sb.AppendLine()

    Return sb.ToString
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToSerializedHttpResponseMessage(Of T)(obj As T) As Http.HttpResponseMessage
    ' The object is serialized with SydadexSerialize and sent as plain text with status 200.
    Return ToHttpResponseMessage(obj.SydadexSerialize, MimeType.Text)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToHttpInternalServerErrorResponseMessage(text As String, Optional ex As Exception = Nothing) As Http.HttpResponseMessage
    ' The body is the message, followed by a blank line and the exception's FullMessage when one
    ' is given. The status is 500.
    Dim sb = New Text.StringBuilder
    sb.AppendLine(text)
    If Not ex Is Nothing Then
      sb.AppendLine()
      sb.AppendLine(ex.FullMessage)
    End If
    Return ToHttpResponseMessage(sb.ToString, MimeType.Text, Net.HttpStatusCode.InternalServerError)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToHttpResponseMessage(text As String, Optional statusCode As Net.HttpStatusCode = Net.HttpStatusCode.OK) As Http.HttpResponseMessage
    Return ToHttpResponseMessage(text, MimeType.Text, statusCode)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToHttpResponseMessage(text As String, contentType As MimeType, Optional statusCode As Net.HttpStatusCode = Net.HttpStatusCode.OK) As Http.HttpResponseMessage
    ' Wraps the text in StringContent with the media type of contentType, then hands it to the
    ' overload that sets content and status.
    Return ToHttpResponseMessage(text.ToStringContent(contentType), statusCode)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToJsonResponse(text As String, Optional statusCode As Net.HttpStatusCode = Net.HttpStatusCode.OK) As Http.HttpResponseMessage
    Return text.ToHttpResponseMessage(MimeType.Json, statusCode)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToStringContent(text As String, mime As MimeType) As Http.StringContent
    ' Passes a null encoding to the three-argument overload, so StringContent uses its UTF-8
    ' default.
    Dim encoding As Text.Encoding = Nothing
    Return ToStringContent(text, mime, encoding)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToHttpResponseMessage(content As Http.HttpContent, statusCode As Net.HttpStatusCode) As Http.HttpResponseMessage
    Return New Http.HttpResponseMessage With {.Content = content, .StatusCode = statusCode}
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsFirstLetterCapitalized(text As String) As Boolean
    ' Returns False for null, empty, or a first character that is not an uppercase letter, such as
    ' a digit.
    Return Not text.IsNullOrEmpty AndAlso IsUpperCase(text.First)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function CapitalizeFirstLetter(text As String) As String
    ' Only the first character changes, so "hELLO" becomes "HELLO". ToUpper uses the current
    ' culture.
    If text.IsNullOrEmpty OrElse text.IsFirstLetterCapitalized Then Return text
    Return text.Left(1).ToUpper & text.Substring(1)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function DecapitalizeFirstLetter(text As String) As String
    If text.IsNullOrEmpty OrElse Not text.IsFirstLetterCapitalized Then Return text
    Return text.Left(1).ToLower & text.Substring(1)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsUpperCase(inputChar As Char) As Boolean
    Return Char.IsUpper(inputChar)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TranslationHash(text As String) As String
    ' Keeps the first four characters of the MD5 text, so the hash is short and distinct texts can
    ' share one.
    Return text.MD5.Left(4)
  End Function

  ''' <summary>
  ''' Intenta convertir una cuerda a una versión
  ''' </summary>
  ''' <param name="versionText">Cuerda a convertir</param>
  <Runtime.CompilerServices.Extension>
  Public Function TryToVersion(versionText As String) As Version
    ' Text with a hyphen is reduced to the part after the last hyphen, so "app-1.2.3" becomes
    ' "1.2.3". Before Version.Parse runs, two to four dot-separated parts and a numeric first part
    ' are required. "1" and "1.2.3.4.5" give Nothing, and so does "v1.2", because "v1" is not
    ' numeric.
    If versionText Is Nothing Then Return Nothing
    If versionText.Contains("-") Then
      Return versionText.Split("-").Last.TryToVersion
    ElseIf Not versionText.EmptyIfNull.Split(".").Count.IsBetween(2, 4) Then
      Return Nothing
    ElseIf versionText.EmptyIfNull.Split(".").First.IsNumericString Then
      Return [Try](Function() System.Version.Parse(versionText), Nothing)
    Else
      Return Nothing
    End If
  End Function

#Region "ExecutableFileInfo"

  ''' <summary>
  ''' Prepara una secuencia de argumentos (que se puede componer de argumentos con espacios y con comillas) y los separa,
  ''' escapando los que requieren un entrecomillado
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function ToCommandLineString(arguments As IEnumerable(Of String)) As String
    ' Arguments containing a space are wrapped in double quotes and the rest are passed as is. All
    ' of them are joined with two spaces.
    Return arguments.
      Select(Function(arg) If(arg.Contains(" "c), arg.EntrecomillaDoble, arg)).
      Join("  ")
  End Function

#End Region

#Region "StringFormat / StringPattern"

  ''' <summary>
  ''' Convierte un patron de format en un patrón de String Format que se puede aplicar directamente a cuerdas u objetos
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function InferPattern(pattern As String) As String
    ' Rewrites every brace token as a positional index in order of appearance, dropping its
    ' contents. "Hi {name}!" becomes "Hi {0}!", "{a} {a}" becomes "{0} {1}", and "{0:N2}" becomes
    ' "{0}". A "{" inside an open token, or a "}" with none open, throws NotExpectedException, so
    ' escaped "{{" is not supported.
    Dim getInferred As Func(Of String) =
      Function()
        Dim sb = New Text.StringBuilder
        Dim level = 0
        Dim bracketIsOpen = False

        For Each c In pattern
          ' Characters inside an open token are skipped, but the closing brace is still appended.
          ' An opening brace is appended here and its index right after.
          If Not bracketIsOpen Or c = "}"c Then sb.Append(c)
          If bracketIsOpen And c = "{"c Then Throw New NotExpectedException
          If Not bracketIsOpen And c = "}"c Then Throw New NotExpectedException

          If c = "{"c Then
            sb.Append(level)
            level += 1
            bracketIsOpen = True
          ElseIf c = "}"c Then
            bracketIsOpen = False
          End If
        Next

        Return sb.ToString
      End Function

    ' The result is cached per pattern in PatternDic, so later calls with the same pattern skip
    ' the scan.
    Return PatternDic.GetOrAdd(pattern, Function(key) getInferred())
  End Function

  ''' <summary>
  ''' Aplica un patrón de formateo a una cuerda que puede contener o no tokens de TEXT pattern {n} o {Variable}
  ''' </summary>
  ''' <param name="pattern">Cuerda pattern: "Hola, {0}" "Hola, {name}"</param>
  ''' <param name="args">Argumentos que aplicar</param>
  <Runtime.CompilerServices.Extension>
  Public Function StringFormat(pattern As String, ParamArray args() As Object) As String
    ' This is plain String.Format: only numeric tokens work, and a named token such as "{name}"
    ' throws FormatException. InferFormat below numbers named tokens first, so "Hello, {who}" with
    ' "World" gives "Hello, World".
    Return String.Format(pattern, args)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function InferFormat(pattern As String, ParamArray args() As Object) As String
    Return String.Format(pattern.InferPattern, args)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function RecommendedStringFormat(value As DateTime, ParamArray args() As Object) As String
    ' "G" includes the time and "d" is the short date. args is ignored.
    If value.HasTime Then
      Return "G"
    Else
      Return "d"
    End If
  End Function

#End Region

#Region "Buscar cuerdas"

  ''' <summary>Determina si una cuerda de texto contiene una serie de caracteres</summary>
  ''' <param name="text">Cuerda en la que buscar</param>
  ''' <param name="search">Cuerda de búsqueda</param>
  <Runtime.CompilerServices.Extension>
  Public Function ContainsSubstring(text As String, search As String) As Boolean
    ' Null text gives False. IndexOf with a string argument uses the current culture.
    If text Is Nothing Then Return False
    Return text.IndexOf(search) >= 0
  End Function

  ''' <summary>Determina si una cuerda de texto contiene una serie de caracteres de entre varias cadenas buscadas</summary>
  ''' <param name="text">Cuerda en la que buscar</param>
  ''' <param name="search">Cuerdas de búsqueda</param>
  ''' <returns>True si contiene alguna de las cuerdas de búsqueda</returns>
  <Runtime.CompilerServices.Extension>
  Public Function ContainsSubstring(text As String, search As IEnumerable(Of String)) As Boolean
    ' Returns True on the first search string found; an empty list gives False.
    For Each s In search
      If ContainsSubstring(text, s) Then Return True
    Next
    Return False
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function ToFormat(stringFormat As String) As IFormat
    ' Null gives Nothing and empty gives unformatted text. Otherwise a letter followed by an
    ' integer picks the format: "N2" is a number with two decimals and thousands separators, "F0"
    ' drops the separators, and "C", "P" and "E" give currency, percentage and scientific. Any
    ' other letter with digits, such as "X4", becomes a custom format. A format whose tail is not
    ' an integer is custom too, unless it is the duration pattern or a known date pattern. The
    ' letter check is case-sensitive, so "n2" is custom.
    If stringFormat Is Nothing Then Return Nothing

    If stringFormat.IsEmpty Then Return New BasicFormat With {.FormatType = BasicFormatTypes.TextWithoutFormat}

    Dim numberOfDecimals As Integer
    Dim numberString = stringFormat.Substring(1)
    If Int32.TryParse(numberString, numberOfDecimals) Then
      Dim letter = stringFormat.First
      If letter = "N" Then
        Return New NumberFormat With {.NumberOfDecimals = numberOfDecimals}
      ElseIf letter = "F" Then
        Return New NumberFormat With {.NumberOfDecimals = numberOfDecimals, .ShowThousandsSeparator = False}
      ElseIf letter = "C" Then
        Return New CurrencyFormat With {.NumberOfDecimals = numberOfDecimals}
      ElseIf letter = "P" Then
        Return New PercentageFormat With {.NumberOfDecimals = numberOfDecimals}
      ElseIf letter = "E" Then
        Return New ScientificFormat With {.NumberOfDecimals = numberOfDecimals}
      Else
        Return New CustomFormat With {.StringFormat = stringFormat}
      End If
    Else
      If stringFormat = "d'.'hh':'mm':'ss" Then
        Return New DurationFormat
      ElseIf DateTimeFormat.KnownDateTimeFormats.Contains(stringFormat) Then
        Return New DateTimeFormat With {.StringFormat = stringFormat}
      Else
        Return New CustomFormat With {.StringFormat = stringFormat}
      End If
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function OperationWithCustomName(renreVo As String) As OperationsWithCustomName?
    ' Enum values are tried in declaration order, and the first whose PatternAttribute pattern
    ' UnFormat accepts is returned. With overlapping patterns the earlier value wins; no match
    ' gives Nothing.
    For Each c As OperationsWithCustomName In GetType(OperationsWithCustomName).GetEnumerationValues
      Dim pattern = c.GetEnumAttributeOnce(Of PatternAttribute).Pattern
      If UnFormat(renreVo, pattern).IsNotNullOrEmpty Then
        Return c
      End If
    Next

    Return Nothing
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ReplaceForAsterisk(text As String) As String
    If text Is Nothing Then Return Nothing
    ' Length is preserved, so a masked value still shows how long it was.
    Return New String("*", text.Length)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function Hide(txt As String, hideTexts As IEnumerable(Of String)) As String
    ' Every occurrence of each non-null key is replaced by asterisks of equal length. Replacement
    ' is case-sensitive, and later keys act on text already masked by earlier ones.
    For Each key In hideTexts.EmptyIfNull.SkipNulls
      txt = txt.Replace(key, key.ReplaceForAsterisk)
    Next
    Return txt
  End Function

  ''' <summary>
  ''' Devuelve los caracteres $"A-C"$ por $['A', 'B', 'C']$.<para></para>
  ''' Devuelve los caracteres $"A,D-J,T"$ por $['A', 'D', 'E', 'F', 'G', 'H', 'I', 'J', 'T']$. 
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function CharsHexRange(txt As String) As Char()
    ' Each integer from HexRange becomes the character with that code.
    Return txt.HexRange.Select(Function(c) Convert.ToChar(c)).ToArray
  End Function

  ''' <summary>
  ''' Convierte "A-C" por 65, 66, 67.<para></para>
  ''' Convierte "A,D-J,T" por $[65, 68, 69, 70, 71, 72, 73, 74, 84]$ 
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function HexRange(txt As String) As IEnumerable(Of Integer)
    ' A comma-separated list is handled item by item through recursion. A single item is
    ' "from-to", or one bound when there is no hyphen, because First and Last are then the same
    ' value. Both bounds go through HexToInteger, and (fin - inicio) + 1 values are produced
    ' starting at inicio, so both ends are included.
    Dim vn = txt.Split(",")
    If vn.Count = 1 Then
      Dim fromTo = txt.Split("-")
      Dim inicio = CStr(fromTo.First).TrimAllWhitespace.HexToInteger
      Dim fin = CStr(fromTo.Last).TrimAllWhitespace.HexToInteger
      Return ((fin - inicio) + 1).Range(inicio)
    Else
      Return vn.SelectMany(AddressOf HexRange)
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ReplaceNumeral(text As String, value As String) As String
    ' Every "#" is replaced, not just the first.
    Return text.Replace("#", value)
  End Function

#Region "Mail Related stuff"

  <Runtime.CompilerServices.Extension>
  Public Function ToMailAddresses(mailAddresses As String) As IEnumerable(Of MailAddress)
    ' The list may use commas or semicolons, as SplitSemicolon decides, and empty entries are
    ' skipped. An entry that MailAddress cannot parse throws FormatException.
    Return mailAddresses.EmptyIfNull.TrimAllWhitespace.SplitSemicolon.SkipEmpties.Select(Function(mail) mail.ToMailAddress())
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToMailAddress(mailAddress As String, Optional displayName As String = Nothing) As MailAddress
    ' Blank input gives Nothing instead of an exception, and a blank display name is treated as
    ' none.
    mailAddress = mailAddress.EmptyIfNull.TrimAllWhitespace
    If String.IsNullOrWhiteSpace(mailAddress) Then Return Nothing
    If String.IsNullOrWhiteSpace(displayName) Then Return New MailAddress(mailAddress)
    Return New MailAddress(mailAddress, displayName)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsValidEmail(mailAddress As String) As Boolean
    Try
      ' Blank input gives Nothing, so reading Address throws and the catch returns False.
      ' Malformed addresses throw FormatException from MailAddress and also give False.
      Return mailAddress.ToMailAddress().Address IsNot Nothing
    Catch ex As Exception
      Return False
    End Try
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function NameAndMail(mailAddress As MailAddress) As String
    ' Gives "Name <address>" when both parts are present; otherwise it gives whichever part is
    ' set.
    If mailAddress.DisplayName Is Nothing Then
      Return mailAddress.Address.TrimAllWhitespace
    ElseIf mailAddress.Address Is Nothing Then
      Return mailAddress.DisplayName.TrimAllWhitespace
    Else
      Return $"{mailAddress.DisplayName} <{mailAddress.Address}>".TrimAllWhitespace
    End If
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function ToHttpMethod(Http As String) As Net.Http.HttpMethod

    ' The name is upper-cased, so "post" maps to the shared Post instance. Names outside the four
    ' listed, such as "patch", produce a new HttpMethod("PATCH").
    Http = Http.ToUpper

    If Http = "POST" Then
      Return Net.Http.HttpMethod.Post
    ElseIf Http = "PUT" Then
      Return Net.Http.HttpMethod.Put
    ElseIf Http = "DELETE" Then
      Return Net.Http.HttpMethod.Delete
    ElseIf Http = "GET" Then
      Return Net.Http.HttpMethod.Get
    Else
      Return New Net.Http.HttpMethod(Http)
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToScalar(text As String, scalarType As ScalarDataType) As Object
    ' Numbers use Double.Parse in the current culture and throw on bad text. Booleans never throw:
    ' "true", "yes" or "1" in any case give True, and anything else gives False. Unknown kinds
    ' return the text unchanged.
    If scalarType = ScalarDataType.Number Then
      Return Double.Parse(text)
    ElseIf scalarType = ScalarDataType.Text Then
      Return text
    ElseIf scalarType = ScalarDataType.Date Then
      Return text.ToDate
    ElseIf scalarType = ScalarDataType.Boolean Then
      Return text.ToLower.IsIn("true", "yes", "1")
    Else
      Return text
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToScalar(text As String, scalarType As ScalarDataType?) As Object
    If scalarType.HasValue Then
      Return text.ToScalar(scalarType.Value)
    Else
      Return text
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function GetUrlParts(path As String) As List(Of String)
    ' Slashes are normalized to "/", outer slashes and whitespace are removed, and empty segments
    ' are skipped, so "/api//v1/items/" gives ["api", "v1", "items"].
    path = path.ToWebSlashes.TrimSlashes.TrimAllWhitespace
    If path.IsEmpty Then
      Return New List(Of String)
    Else
      Return path.Split("/").SkipEmpties.ToList
    End If
  End Function

  ''' <summary>
  ''' Devuelve la cuerda "log" en un elemento HTML CODE que
  ''' muestra en rojo y negrita las líneas que contienen la palabra "Error"
  ''' </summary>
  ''' <param name="log">Texto de log que colorear</param>
  <Runtime.CompilerServices.Extension>
  Public Function LogToHtml(log As String) As XElement
    ' Each log line becomes a span followed by a br element inside one code element. A line
    ' containing "error" in any case gets red bold styling.
    Dim result As New XElement("code")
    result.Add(New XAttribute("style", "line-height:1.3;font-size: 16px"))
    For Each line In log.Lines
      Dim line1 = New XElement("span")
      line1.AddText(line)
      If line.ToUpper.Contains("ERROR") Then
        line1.AddAttribute("style", "color:red;font-weight: bold;")
      End If
      result.Add(line1)
      result.Add(New XElement("br"))
    Next
    Return result
  End Function

#Region "Tabulado"

  <Runtime.CompilerServices.Extension>
  Public Function Tab4(text As String) As String
    Return text.Tabulado("    ")
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function Tab4TalCual(text As String) As String
    Return text.TabuladoTalCual.TabuladoTalCual
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function TrimEndString(text As String, trimString As String) As String
    ' Removes at most one trailing occurrence, using ordinal, case-sensitive equality, so
    ' "file.txt.txt" with ".txt" gives "file.txt". Null or empty arguments, or text shorter than
    ' the suffix, return the text unchanged.
    If trimString.IsNullOrEmpty OrElse text.IsNullOrEmpty OrElse text.Length < trimString.Length Then Return text
    Dim pos = text.Length - trimString.Length
    If text.Substring(pos).Equals(trimString) Then
      Return text.Substring(0, pos)
    Else
      Return text
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function FreeSqlToRenreVo(sql As String) As String
    ' SQL is wrapped in backticks. When the SQL itself contains a backtick, acute accents delimit
    ' it instead, so the delimiter does not clash with the content.
    If Not sql.Contains("`") Then
      Return $"SQL `{sql}`"
    Else
      Return $"SQL ´{sql}´"
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function AddFinalPointIfMissing(text As String) As String
    ' Text is trimmed and gets a final "." unless it already ends in ".", "?" or "!". "Done"
    ' becomes "Done.", and "Really?" is unchanged.
    If Not text.IsNullOrEmpty Then
      text = text.TrimAllWhitespace
      If Not text.EndsWith(".") And Not text.Last.IsIn("?!".ToArray) Then text &= "."
    End If
    Return text
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function EncryptWithYamlHeader(text As String, password As String) As String
    ' 1. Encriptar el texto en una sola línea continua (esto lo sigue haciendo el método existente)
    Dim continuousEncryptedValue As String = text.Encrypt(password)

    ' 2. Construir el Header Yaml segmentando la cadena encriptada y continua en trozos
    Dim sb = New Text.StringBuilder

    ' 3. Apertura del encabezado Yaml
    sb.AppendLine("---")
    ' 4. Clave única que indica encriptación
    sb.AppendLine(String.Format("{0}: {1}", "IsEncrypted", True.SydadexSerialize))
    ' 5. Cremallera de cierre del Yaml Header.
    sb.AppendLine("---")

    sb.AppendLine()
    ' 7. Cuerpo de texto encriptado, segmentado en trozos para mejorar lo visual
    Dim index = 120
    ' The encrypted text is cut into lines whose lengths step down by one from 120 to 20 and then
    ' back up to 120, repeatedly. The first lines hold 120, 119 and 118 characters; when index
    ' reaches 20 the step changes sign, so lengths go 20, 21 and so on. Whatever is left becomes
    ' the last line. The breaks are only visual, and RemoveYamlJoinAllLines joins the lines again
    ' before decryption.
    Dim multiplicadorSegmento = -1
    While continuousEncryptedValue.Length > index
      sb.AppendLine(continuousEncryptedValue.Left(index))
      continuousEncryptedValue = continuousEncryptedValue.Substring(index)
      index = index + multiplicadorSegmento
      ' Cambiar de segmentaje de 20 a 120 alternativamente
      If index = 20 Or index = 120 Then multiplicadorSegmento = -multiplicadorSegmento
    End While
    sb.AppendLine(continuousEncryptedValue)

    ' 8. Devolver el resultado segmentado.
    EncryptWithYamlHeader = sb.ToString
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function YamlValue(Of T)(textOrYamlHeader As String, key As String) As T
    ' The whole text is read as YAML, so a header written by EncryptWithYamlHeader is found. A
    ' missing key returns the default passed as Nothing, which is the default of T.
    Dim yaml = New YamlDictionary(textOrYamlHeader)
    Return yaml.GetValue(Of T)(key, Nothing)
  End Function

  ' Determina si el texto está encriptado mediante la lectura del Header en yaml
  <Runtime.CompilerServices.Extension>
  Public Function IsEncrypted(textOrYamlHeader As String) As Boolean
    ' NameOf gives "IsEncrypted", the key EncryptWithYamlHeader writes. When the key is missing,
    ' the result is False.
    Return textOrYamlHeader.YamlValue(Of Boolean)(NameOf(IsEncrypted))
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsEncryptedWithoutPassword(text As String) As Boolean
    Try
      ' Strips the header, joins the lines and tries to decrypt with no password.
      ' BadPasswordException gives False, other exceptions propagate, and null text gives False
      ' through the null-conditional.
      Return text?.RemoveYamlJoinAllLines.Decrypt(Nothing) IsNot Nothing
    Catch ex As BadPasswordException
      Return False
    End Try
  End Function

#Region "JOIN Yaml Line breaks"

  ''' <summary>
  ''' Une todas las líneas de texto convirtiéndolas en una sola cuerda,
  ''' pero respetando línea a línea la cabecera (si la hay)
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function RemoveYamlJoinAllLines(text As String) As String
    ' Lines are concatenated with no separator, so the breaks EncryptWithYamlHeader inserts into
    ' the cipher text disappear and the single string can be decrypted.
    Return text.RemoveYamlHeader _
                .TrimAllWhitespace _
                .Lines _
                .Join(String.Empty) _
                .TrimAllWhitespace
  End Function

#End Region

  ''' <summary>
  ''' Convierte el tipoto RenreVo a un objeto IStatement 
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function ToStatement(renreVo As String, Optional loc As ISharedLocation = Nothing) As IStatement
    ' Single throws when the text parses to zero statements or to several.
    Return renreVo.ToStatements(loc).Single
  End Function

#Region "Deserialize"

  <Runtime.CompilerServices.Extension>
  Public Function SydadexDeserialize(Of T)(sdl As String, Optional location As FileLocation = Nothing) As T
    ' The project directory comes from the location's root, or is Nothing when there is no
    ' location. If deserialization fails without a location, the original exception is rethrown.
    ' With a location, it is wrapped in a SydadexException whose localized message names the
    ' location's Localizator and the inner exception.
    Dim env = New EtlEnvironment With {.ProjectDirectory = location?.Cast(Of FileLocation).Root}
    Dim engine = New EngineContext With {.Environment = env}
    Try
      Return sdl.SydadexDeserialize(Of T)(location, engine)
    Catch ex As Exception
      If location Is Nothing Then Throw
      Throw New Sydadex.Sql.SydadexException(String.Format(Common.Language.Literals.UnexpectedErrorWhileDeserializingFileParameter, location.Localizator, ex))
    End Try
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function ToSydadexConsulta(renreVo As String) As ISydadexConsulta
    ' Throws through ToQueryStatement when the text is not a query.
    Return ToQueryStatement(renreVo)
  End Function

#Region "Conexiones Transpiler Context y Engine Context"

  <Runtime.CompilerServices.Extension>
  Public Function ExecuteNonQuery(renreVo As String, context As Sql.TranspileContext) As Integer?
    Dim engine As EngineContext = context.EngineContext
    Return context.Connection.ExecuteNonQuery(renreVo, engine)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ExecuteQuery(renreVo As String, engine As EngineContext) As DataTable
    ' The text must parse to a query; ToQueryStatement throws otherwise.
    Dim result = renreVo.ToQueryStatement.ExecuteQuery(engine)
    Return result
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ExecuteNonQuery(renreVo As String, engine As EngineContext) As Integer?
    Dim result = engine.Connection.ExecuteNonQuery(renreVo, engine)
    Return result
  End Function

#End Region

#Region "Transformaciones de texto equivalente"

  <Runtime.CompilerServices.Extension>
  Public Function CamelCase(text As String) As String
    ' Weird characters are removed, the words are title-cased and concatenated, and only base-62
    ' characters are kept, so "hello big world" gives "HelloBigWorld". Words already in capitals
    ' stay so because ToTitleCase leaves them alone: "API key" gives "APIKey".
    Return String.Concat(text _
      .RemoveWeirdChars() _
      .ToTitleCase _
      .Words) _
      .OnlyBase62Chars
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToCamelCase(snakeCase As String) As String
    ' Spaces count as underscores, empty parts are skipped, and each part is title-cased before
    ' the parts are joined.
    Return snakeCase _
      .Replace(" ", "_") _
      .Split("_"c) _
      .SkipEmpties _
      .Select(Function(word) word.ToTitleCase) _
      .Join
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToKebabCase(text As String) As String
    ' Uses the library's lower kebab-case naming policy, so "OrderLineItem" becomes
    ' "order-line-item".
    Return System.Text.Json.JsonNamingPolicy.KebabCaseLower.ConvertName(text)
  End Function

#End Region

#Region "Acceso a Dependency Injection"

  <Runtime.CompilerServices.Extension>
  Public Function TryToDate(txtDate As String) As Date?
    Try
      ' Any exception from ToDate gives Nothing.
      Return txtDate.ToDate
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function ToJsonNode(json As String) As Text.Json.Nodes.JsonNode
    Return System.Text.Json.Nodes.JsonNode.Parse(json)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToJsonObject(json As String) As Text.Json.Nodes.JsonObject
    ' The parsed node is converted to JsonObject, so a JSON array or scalar at the root fails the
    ' conversion even though it parses.
    Return System.Text.Json.Nodes.JsonNode.Parse(json)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToJsonElement(json As String) As Text.Json.JsonElement
    ' Null or empty text gives the default JsonElement, whose ValueKind is Undefined.
    Return json.JsonDeserialize(Of Text.Json.JsonElement)
  End Function

  <System.Runtime.CompilerServices.Extension>
  Function JsonDeserializeOf(json As String, t As Type) As Object
    ' Lets callers deserialize to a type known only at runtime: JsonDeserialize is looked up by
    ' name and closed over t. The module declares a single method with exactly that name, so the
    ' lookup is unambiguous. Adding an overload named JsonDeserialize would make GetMethod throw
    ' AmbiguousMatchException.
    Return GetType(ExtensionesDeString).GetMethod("JsonDeserialize").MakeGenericMethod(t).InvokeStaticFunction(Of Object)(json)
  End Function


#Region "JsonDeserialize"

  <Runtime.CompilerServices.Extension>
  Public Function JsonDeserialize(Of T)(json As String) As T
    ' Null or empty JSON gives default(T): Nothing for reference types and zero values for
    ' structures. The serializer options are chosen per type through JsonSerializerOptions.
    If json.NullIfEmpty Is Nothing Then Return Nothing
    Try
      Dim Options = GetType(T).JsonSerializerOptions
      Return Text.Json.JsonSerializer.Deserialize(Of T)(json, Options)
    Catch ex As Exception
      Throw
    End Try
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JsonDeserializeEtlEnvironment(json As String, source As FileLocation) As EtlEnvironment
    Return json.JsonDeserializeEtlEnvironment(source.Root)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JsonDeserializeEtlEnvironment(json As String, projectDirectory As IDirectoryLocation) As EtlEnvironment
    ' ProjectDirectory is overwritten after deserialization, so any value in the JSON is replaced
    ' by the argument.
    Dim result = json.JsonDeserialize(Of EtlEnvironment)
    result.ProjectDirectory = projectDirectory

    Return result
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TryJsonDeserialize(Of T)(json As String) As T
    ' Any failure, including malformed JSON, gives default(T).
    Return [Try](Function() json.JsonDeserialize(Of T), Nothing)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JsonToDictionary(json As String) As ObjectDictionary
    Return json.JsonDeserializeDictionary()
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JsonDeserializeDictionary(json As String) As ObjectDictionary
    ' The parsed element is cleaned into plain values and cast to ObjectDictionary, so the root is
    ' expected to be a JSON object.
    Return CType(json.ToJsonElement.Clean, ObjectDictionary)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function NoTranslate(txt As String) As String
    ' Returns its argument unchanged. Calls below wrap regex and SQL literals in it.
    Return txt
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtWebTokenEmail(accessToken As String) As String
    ' The token string may carry several tokens joined by "|". The first token whose payload has
    ' an "email" claim supplies the result, and Nothing is returned if none does.
    For Each token In accessToken.Split("|")
      Dim result = JsonWebTokens.GetPayload(token)?.GetIfExists("email")
      If result IsNot Nothing Then Return CStr(result)
    Next
    Return Nothing
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtWebTokenUserId(accessToken As String) As String
    Return CType(JsonWebTokens.GetPayload(accessToken)?.GetIfExists("sub"), String)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtWebTokenName(accessToken As String) As String
    Return CType(JsonWebTokens.GetPayload(accessToken)?.GetIfExists("name"), String)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtIssuedAt(accessToken As String) As Nullable(Of DateTime)
    ' "iat" and "exp" hold seconds since the Unix epoch. The claim is read as text, parsed with
    ' ToInt and converted with FromTimestampToDate, and a missing claim gives Nothing.
    Dim At As String = JsonWebTokens.GetPayload(accessToken)?.GetIfExists("iat")
    If At Is Nothing Then Return Nothing
    Return At.ToInt.FromTimestampToDate
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtExpiresAt(accessToken As String) As Nullable(Of DateTime)
    Dim At As String = JsonWebTokens.GetPayload(accessToken)?.GetIfExists("exp")
    If At Is Nothing Then Return Nothing
    Return At.ToInt.FromTimestampToDate
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtWebTokenUserName(accessToken As String) As String
    If accessToken.IsNullOrEmpty Then Return Nothing

    ' The user name comes from the first of three claims, tried in this order. An empty token
    ' returns Nothing before any parsing.
    Dim payload = JsonWebTokens.GetPayload(accessToken)
    Dim getters = New Func(Of String)() {
      Function() CStr(payload?.GetIfExists("username")),
      Function() CStr(payload?.GetIfExists("user_id")),
      Function() CStr(payload?.GetIfExists("cognito:username"))}
    Return getters.Coalesce
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtWebTokenPicture(accessToken As String) As String
    Return CType(JsonWebTokens.GetPayload(accessToken)?.GetIfExists("picture"), String)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtWebTokenTokenUse(accessToken As String) As String
    Return CType(JsonWebTokens.GetPayload(accessToken)?.GetIfExists("token_use"), String)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function JwtWebTokenIssuer(accessToken As String) As String
    Return CType(JsonWebTokens.GetPayload(accessToken)?.GetIfExists("iss"), String)
  End Function

#End Region

#Region "RegEx functions"

  <Runtime.CompilerServices.Extension>
  Public Function RegExMatches(txt As String, regEx As String) As MatchCollection
    Return txt.RegExMatches(regEx, RegexOptions.None)
  End Function

  ''' <summary>
  ''' Analiza una expresion regular dentro de un texto y devuelve una colección de matching "match" con todos los casos
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function RegExMatches(txt As String, regEx As String, opt As RegexOptions) As MatchCollection
    ' Regex.Matches is evaluated lazily, so matching happens as the collection is read.
    Return System.Text.RegularExpressions.Regex.Matches(txt, regEx, opt)
  End Function

  ''' <summary>
  ''' Sustituye las expresiones regulares de un texto por el evaluador personalizado
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function RegExReplace(txt As String, regularExpression As String, evaluator As MatchEvaluator) As String
    ' Singleline makes "." match line breaks too, so a pattern can span lines. A new Regex is
    ' built on every call.
    Dim regex As New Regex(regularExpression, RegexOptions.Singleline)

    Return regex.Replace(txt, evaluator)
  End Function

#End Region

#Region "Find File / Directory"

  <Runtime.CompilerServices.Extension>
  Public Function IsValidFilenamePattern(filename As String) As Boolean
    ' Accepts bare names, wildcards included, and rejects anything with a slash, backslash or
    ' colon, so paths and drive prefixes are refused.
    If filename.IsNullOrEmpty Then Return False
    If filename.ContainsAny("/\:") Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Recorre las carpetas PATH de dos maneras:
  '''   1) Comprobando si el nombre del fichero es un AbsolutePath y lo comprueba con IfExists
  '''   2) Comprobando si el nombre del fichero NO es un AbsolutePath y busca en las PATH Variable
  ''' </summary>
  ''' <param name="filename">Nombre de un fichero o ruta absoluta que buscar</param>
  ''' <returns>Lista de Fileinfo de las ocurrencias encontradas</returns>
  <Runtime.CompilerServices.Extension>
  Public Function FindFilesInfo(filename As String) As List(Of IO.FileInfo)
    ' A value that is a valid full path but not a bare name is looked up directly. A bare name
    ' without separators is searched for in each PATH directory, and anything else gives an empty
    ' list. And evaluates both tests.
    If Not filename.IsValidFileName And filename.IsValidFileFullName Then
      Return {filename.ToFileInfo.IfExists}.ToList
    ElseIf Not filename.ContainsAny("/\:") Then
      Return Files.FindFilesInPathVariableDirectories(filename).ToList
    Else
      Return New List(Of IO.FileInfo)
    End If
  End Function

  ''' <summary>
  ''' Devuelve una fileinfo si sólo hubiese una ocurrencia
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function FindFileInfo(filename As String) As IO.FileInfo
    Dim result = filename.FindFilesInfo
    ' Zero hits and several hits both give Nothing, so an ambiguous name is not resolved.
    If result.Count = 1 Then
      Return result.Single
    Else
      Return Nothing
    End If
  End Function

#End Region

#Region "DEEP L"

  ''' <summary>
  ''' Traduce del Inglés al Español de España un texto
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function TranslateEnglishToSpanish(text As String) As String
    ' The target language is passed before the source language.
    Return Statics.Translate.TranslateText(text, Languages.Spanish, Languages.English)
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function TryDecrypt(text As String, Optional password As String = Nothing) As String
    ' Any failure, including a wrong password, gives Nothing.
    Return [Try](Function() text.Decrypt(password), Nothing)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToDxFormat(typeName As String, precision As Integer?) As Dictionary(Of String, Object)
    ' "type" is always present, and "precision" is added only for a non-negative value.
    ' ("fixedPoint", 2) gives both keys, while Nothing or -1 gives only "type".
    Dim result = New Dictionary(Of String, Object) From {{"type", typeName}}
    If precision.HasValue AndAlso precision.Value >= 0 Then result.Add("precision", precision.Value)
    Return result
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function FixCodeIdentation(xml As String) As String
    ' Removes the line break and indentation between "<pre>" and "<code", so the rendered block
    ' does not start with an empty line. At least one "\n" must be present for the regex to match.
    Return xml.RegExReplace(NoTranslate("<pre>\r*\n\s*<code"), Function(match) "<pre><code")
  End Function

#Region "Encode and decode Json Classes"

  <Runtime.CompilerServices.Extension>
  Public Function EncodeJsonFunction(functionCode As String) As String
    ' Neither the mark nor the Base64 text contains a double quote. Once serialized into a JSON
    ' string, DecodeJsonFunctions can find the whole value with a lazy match that ends at the
    ' closing quote.
    Return $"{JsonFunctionConverterMark}{functionCode.EncodeBase64()}"
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function DecodeJsonFunctions(functionCode As String) As String
    ' Each quoted, marked value is replaced by its decoded code without the quotes, so the JSON
    ' ends up holding raw function code where a string was.
    Return functionCode.RegExReplace(
                            (JsonFunctionConverterMark & "(.*?)").EntrecomillaDoble,
                            Function(m) m.Value.QuitaComillas.Substring(JsonFunctionConverterMark.Length).DecodeBase64)
  End Function

#End Region

#Region "Css Variables"

  <Runtime.CompilerServices.Extension>
  Public Function ChangeCssVariable(css As String, variableName As String, value As String) As String
    ' An empty value leaves the CSS unchanged. Only values made of letters, digits, "_" and "#"
    ' are matched, so "--main-color: #fff;" with "#000" becomes "--main-color: #000;", while a
    ' value such as "1.5rem" or "rgb(0,0,0)" is not found and stays.
    If value.IsNullOrEmpty Then Return css

    Dim regex = NoTranslate($"--{variableName}:\s*([a-zA-Z0-9_#]*);")
    Return css.ReplaceRegEx(regex, Function(m) $"--{variableName}: {value};", RegexOptions.Singleline)
  End Function

#End Region

  ''' <summary>
  ''' Sólo las letras y los dígitos de 0 a 9 sin acentos, ni eñes, ni otras letras específicas de un idioma
  ''' </summary>
  ''' <param name="text">textoque limpiar</param>
  <Runtime.CompilerServices.Extension>
  Public Function EnglishLettersAndDigitsOnly(text As String) As String
    ' Keeps only characters found in Base62Chars and concatenates them, so accented letters,
    ' spaces and punctuation are dropped.
    Return text.Where(Function(c) Base62Chars.Contains(c)).Concat
  End Function

#Region "Obtener caracteres que cumplan ciertas condiciones"

  ''' <summary>
  ''' Extrae una URL limpia para que pueda servir de carpeta en la web
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function NiceUrlNameOnlyEnglishLettersAndDigits(url As String) As String
    Return url.EmptyIfNull.NiceUrlName.EnglishLettersAndDigitsOnly
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function GetAllChars(charPattern As String) As String
    ' charPattern is placed inside a regex character class, and every character of NormalChars
    ' that matches it is returned in NormalChars order. "a-c0-2" gives those of a, b, c, 0, 1 and
    ' 2 that NormalChars contains.
    Dim rg = $"[{charPattern}]"
    Return NormalChars.Select(Function(c) CStr(c)).Where(Function(c) c.RegExMatches(rg).Count = 1).Join
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function MatchesCharPattern(text As String, charPattern As String) As Boolean
    Dim vc = GetAllChars(charPattern)
    ' Empty text gives True, since All holds on an empty sequence.
    Return text.All(Function(c) vc.Contains(c))
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function AddSpace(cadena As String) As String
    Return cadena & " "
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function SimplifyJsonDates(json As String) As String
    Return json.ReplaceRegEx(IsoDatePattern, Function(m) m.Groups(1).Value.EntrecomillaDoble, RegexOptions.Singleline)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function LastLogsSql(procedureName As String) As String
    ' The procedure name is written as a literal through SydadexSerialize, and the newest 1000 log
    ' rows for it come first.
    Return $"SELECT TOP 1000 * FROM Sydadex$Logs WHERE Description={procedureName.SydadexSerialize} ORDER BY Id DESC"
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function LastLogGanttSql(procedureName As String) As String
    Dim sb = New Text.StringBuilder

    ' The inner query picks the Id of the most recent log row for the procedure. The outer query
    ' keeps the log rows linked to that Id through the using(RootId Id) clause.
    sb.AppendLine("SELECT *")
    sb.AppendLine("FROM Sydadex$Logs")
    sb.AppendLine("SEMI JOIN (")
    sb.AppendLine("   SELECT TOP 1")
    sb.AppendLine("       Id")
    sb.AppendLine("   FROM Sydadex$Logs")
    sb.AppendLine(NoTranslate($"   WHERE Description={procedureName.SydadexSerialize}"))
    sb.AppendLine("   ORDER BY Id DESC")
    sb.AppendLine(") log using(RootId Id)")

    Return sb.ToString
  End Function

  <Runtime.CompilerServices.Extension>
  Function Cname(domainName As String) As String
    Try
      ' Resolves the name through DNS and returns the host name reported for the entry. Any
      ' failure gives Nothing.
      Return Net.Dns.GetHostEntry(domainName).HostName
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  <Runtime.CompilerServices.Extension>
  Function IP(domainName As String) As String
    Try
      Dim host = Net.Dns.GetHostEntry(domainName)

      ' Only IPv4 addresses are kept and joined by commas; IPv6 addresses are left out. Any
      ' resolution failure gives Nothing.
      Return host.AddressList.
        Where(Function(address) address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork).
        Select(Function(address) (address, value:=address.ToString)).
        Select(Function(item) item.value).
        JoinComma
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function IsWhiteSpace(txt As Char) As Boolean
    ' The character is widened to a one-character String. Chr(0), which FirstOrDefault returns for
    ' an empty string, is not whitespace, so StartsWithWhitespace on "" is False.
    Return String.IsNullOrWhiteSpace(txt)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function QuoteConsoleArgument(arg As String) As String
    If arg Is Nothing Then Return Nothing
    ' Embedded double quotes become single quotes before the whole argument is quoted, so a "b"
    ' comes out as a 'b' inside double quotes. Arguments with spaces are quoted, and others are
    ' returned as is.
    If arg.Contains("""") Then Return arg.Replace("""", "'").EntrecomillaDoble
    If arg.Contains(" ") Then Return arg.EntrecomillaDoble

    Return arg
  End Function

  ''' <summary>
  ''' Reemplaza una cuerda en una posición determinada
  ''' </summary>
  ''' <param name="word">Cuerda que modificar</param>
  ''' <param name="index">Posición donde reemplazar</param>
  ''' <param name="value">Cuerda con la que reemplazar</param>
  <Runtime.CompilerServices.Extension>
  Public Function ReplaceAtIndex(word As String, index As Integer, value As String) As String
    ' Replaces one character with a whole string, so the result can grow: "a=b" with index 1 and
    ' ": " gives "a: b". index must be inside the string.
    Dim chars = word.Select(Function(c) c.ToString).ToList
    chars(index) = value
    Return chars.Join(String.Empty)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function StartsWithWhitespace(line As String) As Boolean
    Return line IsNot Nothing AndAlso line.FirstOrDefault.IsWhiteSpace
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function YamlKey(yamlLine As String) As String
    ' Takes the text before the first colon, trimmed and unquoted, so a quoted "name" followed by
    ' ": x" gives name.
    Return yamlLine.Split(":").First.TrimAllWhitespace.QuitaComillas
  End Function

  ''' <summary>
  ''' Dada una línea de texto en formato Yaml, la migra sustituyendo el signo '=' por ': '
  ''' </summary>
  ''' <param name="yamlLine">$"propiedad = valor"$</param>
  ''' <returns>$"propiedad: valor"$</returns>
  <Runtime.CompilerServices.Extension>
  Friend Function YamlMigrateLine(yamlLine As String) As String
    Dim posEqual = yamlLine.IndexOf("=")
    If yamlLine.StartsWithWhitespace Then Return yamlLine
    If posEqual > 1 AndAlso (Not yamlLine.Contains(":") Or posEqual < yamlLine.IndexOf(":")) Then
      Return yamlLine.ReplaceAtIndex(CInt(posEqual), ": ")
    Else
      Return yamlLine
    End If
  End Function

#Region "AppendLineIfNotNull"

  ''' <summary>
  ''' Devuelve la longitud de la cuerda más larga
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function MaxLength(items As IEnumerable(Of String)) As Integer
    ' Null items count as length 0, and a null or empty list gives MaxOrDefault's default.
    Return items.EmptyIfNull.Select(Function(i) i.EmptyIfNull.Length).MaxOrDefault
  End Function

  ''' <summary>
  ''' Añade una línea de texto sólo en el caso de que exista.
  ''' </summary>
  ''' <param name="sb">Constructor de cuerdas</param>
  ''' <param name="line">Línea que añadir. Si es Nothing, no se hace nada.</param>
  <Runtime.CompilerServices.Extension>
  Public Sub AppendLineIfNotNull(sb As Text.StringBuilder, line As String)
    If line IsNot Nothing Then sb.AppendLine(line)
  End Sub

#End Region

  ''' <summary>
  ''' Elimina la tabulación indexando las líneas en la primera tabulación encontrada
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function RemoveTab(text As String) As String
    ' Trailing whitespace is removed, blank lines are dropped, and the smallest leading-whitespace
    ' count is cut from every line, with tabs and spaces counting one each. "    a" and "      b"
    ' give "a" and "  b". Blank lines do not survive in the output.
    Dim noEmptyLines = text.TrimEndWhitespaceInEveryLine().Lines.SkipEmpties
    If noEmptyLines.Count = 0 Then Return String.Empty
    Dim minIndentation = noEmptyLines.Min(Function(line) line.TakeWhile(Function(c) c.IsWhiteSpace()).Count)

    Return noEmptyLines.Select(Function(line) line.Substring(minIndentation)).JoinLines
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TrimEndWhitespaceInEveryLine(text As String) As String
    Return text.Lines.Select(Function(l) l.TrimEndWhitespaces).JoinLines
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TrimAllWhitespaceInEveryLine(text As String) As String
    Return text.Lines.
      Select(Function(l) l.TrimAllWhitespace).
      JoinLines
  End Function

#Region "Css + Yaml <-> HTML Request"

  <Runtime.CompilerServices.Extension>
  Public Function CssYamlToFormUrlEncodedContent(cssYaml As String) As Net.Http.FormUrlEncodedContent
    Return CssYamlToValues(cssYaml).ToFormUrlEncodedContent
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function CssYamlToStringDictionary(cssYaml As String) As Dictionary(Of String, String)
    ' Dictionary.Add throws ArgumentException when a key appears twice.
    Dim result = New Dictionary(Of String, String)
    For Each v In CssYamlToValues(cssYaml)
      result.Add(v.Key, v.Value)
    Next
    Return result
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function GetValue(
      values As IEnumerable(Of KeyValuePair(Of String, String)),
      key As String) As String

    ' Keys are compared with "=", while RemoveKey uses EsEquivalente. A missing key gives the
    ' Value of a default pair, which is Nothing.
    Return values.EmptyIfNull.FirstOrDefault(Function(kv) kv.Key = key).Value
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ContainsKey(
      values As IEnumerable(Of KeyValuePair(Of String, String)),
      key As String) As Boolean

    Return values.EmptyIfNull.Any(Function(kv) kv.Key = key)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function RemoveKey(
      values As IEnumerable(Of KeyValuePair(Of String, String)),
      key As String) As IEnumerable(Of KeyValuePair(Of String, String))

    Return values.Where(Function(value) Not value.Key.EsEquivalente(key))
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ConcatCssYamlToValues(values As IEnumerable(Of KeyValuePair(Of String, String))) As String
    ' Pairs are written as "key:value" and joined by ";". An empty sequence gives Nothing.
    Dim result = values.Select(Function(value) $"{value.Key}:{value.Value}").NullIfEmpty
    If result Is Nothing Then Return Nothing

    Return result.Join(";")
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function CssYamlAddValue(cssYaml As String, key As String, value As String) As String
    ' The pair is appended without removing an existing one with the same key, so the key can
    ' appear twice.
    Dim current = CssYamlToValues(cssYaml).ToList
    current.Add(New KeyValuePair(Of String, String)(key, value))
    Return ConcatCssYamlToValues(current)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function CssYamlRemoveKey(cssYaml As String, key As String) As String
    Return CssYamlToValues(cssYaml).RemoveKey(key).ConcatCssYamlToValues
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function CssYamlToValues(cssYaml As String) As IEnumerable(Of KeyValuePair(Of String, String))
    Return CssYamlToYaml(cssYaml).Values
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function CssYamlToYaml(cssYaml As String) As YamlDictionary
    ' Each ";"-separated declaration becomes one YAML line, so "color:red; width:2" is read as two
    ' keys.
    Dim vcLines = cssYaml.EmptyIfNull.Split(";").Select(Function(line) line.TrimAllWhitespace)
    Return New YamlDictionary(vcLines.SkipEmpties.JoinLines)
  End Function

#End Region

  <Runtime.CompilerServices.Extension>
  Public Function YamlSerialize(Of T)(value As T) As String
    ' The runtime type picks the serializer, so a derived instance uses its own. A null value
    ' falls back to T, and a type without a serializer uses NullYamlSerializer. The serializer is
    ' built with the value as its constructor argument.
    Dim valueType = If(value Is Nothing, GetType(T), value.GetType)
    Dim serializerType = valueType.YamlSerializer
    If serializerType Is Nothing Then serializerType = GetType(NullYamlSerializer)
    Return DirectCast(serializerType.InvokeConstructor(value), IYamlSerializer).Serialize
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function TryYamlDeserialize(Of T)(value As String) As T
    Return [Try](Function() YamlDeserialize(Of T)(value), Nothing)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function YamlDeserialize(Of T)(value As String) As T
    ' The YAML is parsed first, then one of four paths builds the result. IExpression(Of X) is
    ' built from the raw text for X, and plain IExpression from the parsed value. Types whose
    ' serializer has no Deserialize-marked method go through CreateFrom, and the rest through that
    ' static method.
    Dim sdl = StringYamlSerializer.Deserialize(value)
    Dim deserializeMethod = GetType(T).YamlSerializer?.GetMethodWithAttribute(Of DeserializeAttribute)
    If GetType(T).GenericTypeDefinition Is GetType(IExpression(Of )) Then
      Dim argType = GetType(T).GenericTypeArguments.Single
      Return CType(CObj(value.ToExpressionOf(argType)), T)
    ElseIf GetType(T) Is GetType(IExpression) Then
      Return CType(CObj(sdl.ToExpression(Nothing)), T)
    ElseIf deserializeMethod Is Nothing Then
      Return CType(GetType(T).CreateFrom(sdl, Nothing), T)
    Else
      Return deserializeMethod.InvokeStaticFunction(Of T)(sdl)
    End If
  End Function

#Region "Hashtags"

  ''' <summary>
  ''' Devuelve todos los hashtags de un texto
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function Hashtags(text As String) As IEnumerable(Of String)
    ' A hashtag must follow whitespace or the start of the text, so "a#b" is ignored. It runs over
    ' letters, digits and hyphens and stops at any other character, so "Hi #new-feature, ok" gives
    ' "#new-feature".
    Dim regexPattern = "(?<=\s|^)#([\p{L}\p{N}-]+(?:-[\p{L}\p{N}-]+)*)"
    Dim vcHashtags = text.RegExMatches(regexPattern, RegexOptions.IgnoreCase)

    Return vcHashtags.Select(Function(match) $"#{match.Groups(1).Value}")
  End Function

  ''' <summary>
  ''' Devuelve el texto sin los palabras que empiecen por #
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function TextWithoutHashtags(text As String, Optional hastags As IEnumerable(Of String) = Nothing) As String
    Dim result = New Text.StringBuilder
    For Each line In text.Lines
      ' Without a list, every word starting with "#" is removed; with one, only the listed
      ' hashtags are, compared case-insensitively. Words collapses repeated spaces on each line,
      ' and the final trailing whitespace is trimmed.
      result.AppendLine(line.Words.Where(Function(w) Not w.IsHashtag(hastags)).JoinSpace)
    Next
    Return result.ToString.TrimEndWhitespaces
  End Function

  <Runtime.CompilerServices.Extension>
  Private Function IsHashtag(word As String, Optional hastags As IEnumerable(Of String) = Nothing) As Boolean
    Return word.StartsWith("#") AndAlso (hastags Is Nothing OrElse hastags.ContainsInsensitive(word))
  End Function

  ''' <summary>
  ''' Recupera el primer Enum encontrado en hashtag con el nombre de alguno de sus posibles valores<para></para>
  ''' Ej de hashtags: <c>Hola #amigo Mensaje With #Highlight And #Warning</c><para></para>
  ''' Ej de valores buscados: <c>{Highlight, ResizeImage, Warning}</c>
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function GetEnumHashtag(Of T As Structure)(text As String) As T?
    ' Enum declaration order decides, not text order. For "#Warning #Highlight" and values
    ' {Highlight, ResizeImage, Warning}, Highlight is returned. Matching ignores case, and no
    ' match gives Nothing.
    Dim hashtags = text.Hashtags.Select(Function(h) h.TrimStart("#"c))
    For Each item As Object In GetType(T).GetEnumValues
      If hashtags.ContainsInsensitive(item.ToString) Then Return CType(item, T)
    Next
    Return Nothing
  End Function

#End Region


  ''' <summary>
  ''' Devuelve un TableIdentifier. Si sólo se indica el tableName, se resuelve el schema
  ''' mediante la parte izquierda del putno (si la hubiese). Si se indica el schemaName(Independiente rom tableName),
  ''' se concatenan y se produce un ToIdentifier equivalente
  ''' </summary>
  ''' <param name="tableName">Nombre de la tabla</param>
  ''' <param name="schemaName">Nombre del esquema</param>
  <Runtime.CompilerServices.Extension>
  Public Function ToTableIdentifier(tableName As String, Optional schemaName As String = Nothing) As IIdentifier
    ' Without a schema, the table name is parsed as is, so "dbo.Orders" keeps its schema. With
    ' one, both parts are bracketed where EncorchetaSiToca requires and joined with a dot.
    If tableName Is Nothing Then Return Nothing
    If schemaName Is Nothing Then Return tableName.ToIdentifier
    Return $"{schemaName.EncorchetaSiToca}.{tableName.EncorchetaSiToca}".ToIdentifier
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function PathDirectory(path As String) As String
    ' Works on "/" only. "a/b/c.txt" gives "a/b/", a single segment such as "file" gives "/", and
    ' a lone slash or an empty path gives Nothing.
    If path.IsNullOrEmpty OrElse {"/", "\"}.Contains(path) Then Return Nothing
    Return path.Trim("/"c).Split("/").AllButLast.Join("/") & "/"
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function PathName(path As String) As String
    ' Trailing slashes are removed first, so "a/b/" gives "b".
    path = path?.TrimEnd("/"c)
    If path Is Nothing Then Return Nothing
    Return path.Split("/").Last
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function PlainContent(text As String, isSCSS As Boolean) As String
    Dim result = text.RemoveYamlHeader
    ' SCSS is compiled only when an operating-system service is available. Otherwise the text is
    ' returned without its header but uncompiled.
    If isSCSS AndAlso Statics.OperatingSystem IsNot Nothing Then result = Statics.OperatingSystem.ToCSS(result)
    Return result
  End Function

  ''' <summary>
  ''' Parte un texto que puede contener fragmentos en Code Markdown y los separa en distintos bloques de texto y código
  ''' </summary>
  <Obsolete("ESto está igual en ChatContent. Pronto se tendrá que eliminar de aquí.")>
  <Runtime.CompilerServices.Extension>
  Public Function ToAIMessages(content As String) As List(Of AIMessage)
    Dim contentParts = New List(Of AIMessage)
    Dim bloqueActual = AIMessageType.Text
    Dim texto = New Text.StringBuilder

    ' A fence line is one that starts with ``` after trimming, language tag included. Each one
    ' closes the current block and switches between text and code; fence lines themselves are
    ' dropped and empty blocks filtered out. "Hi", a fence, "x", a fence, "Bye" gives text "Hi",
    ' code "x" and text "Bye". An unclosed fence leaves the rest as code.
    For Each line In content.Lines
      If line.TrimAllWhitespace.StartsWith("```") Then
        contentParts.Add(New AIMessage(texto.ToString.TrimAllWhitespace, bloqueActual))
        texto = New Text.StringBuilder
        If bloqueActual = AIMessageType.Text Then
          bloqueActual = AIMessageType.Code
        Else
          bloqueActual = AIMessageType.Text
        End If
      Else
        texto.AppendLine(line)
      End If
    Next

    contentParts.Add(New AIMessage(texto.ToString.TrimAllWhitespace, bloqueActual))

    Return contentParts.Where(Function(item) item.Content.IsNotEmpty).ToList
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function AddInitialAndFinalCrLf(text As String) As String
    Return vbCrLf & text & vbCrLf
  End Function

  ''' <summary>
  ''' Determina si un $path$ es $relative$ y además es interpretada como una ruta FROM ROOT por $work directory$
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function IsRelativeFromFile(path As String) As Boolean
    ' "docs/a.md" is relative from the file, while a path rooted with a single slash is the
    ' from-root case. "//server/share" is double-rooted and excluded from both. GetFileLocation
    ' and GetDirectoryLocation use this test to resolve against the source file's folder.
    Return path.IsRelativePath AndAlso Not path.IsEmpty AndAlso Not path.IsPathRootedSingle
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsRelativeFromRoot(path As String) As Boolean
    Return path.IsRelativePath AndAlso Not path.IsEmpty AndAlso path.IsPathRootedSingle
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsPathRooted(path As String) As Boolean
    Return IO.Path.IsPathRooted(path)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsPathRootedDouble(path As String) As Boolean
    ' The check runs after conversion to web slashes, so "\\server\share" counts as double-rooted
    ' too.
    Return path.ToWebSlashes.StartsWith("//") AndAlso path.IsPathRooted()
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsPathRootedSingle(path As String) As Boolean
    Return path.IsPathRooted() AndAlso Not path.IsPathRootedDouble()
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function Tabulado(cadena As String, Optional tabulacion As String = vbTab) As String
    ' Each line has its trailing whitespace trimmed and the prefix added. Lines are joined with
    ' CRLF, and no final line break is added.
    Return _
      String.Join(vbCrLf, cadena.TrimmedEndLines.Select(Function(line) $"{tabulacion}{line}"))
  End Function

#Region "Rest API"

  ''' <summary>
  ''' Permite convertir directamente un argumento de búsqueda [q] al RenreVo de filtro
  ''' </summary>
  ''' <param name="q">Argumento de búsqueda libre con palabras pertenecientes a las ApiSearchParameters</param>
  ''' <param name="parameters">Lista de ApiSearchParameters que filtran el GET</param>
  ''' <returns>RenreVo interpretado a partir de los parámetros de búsqueda q</returns>
  <Runtime.CompilerServices.Extension>
  Public Function SearchPredicateToRenreVo(q As String, parameters As IEnumerable(Of ApiSearchParameter)) As String
    ' The free search text is parsed against the allowed parameters, and the resulting predicates
    ' are joined with AND.
    Return _
      ApiSearchParser.Parse(q, parameters).
      Select(Function(p) p.RenreVo).
      JoinAND
  End Function

  ''' <summary>
  ''' Limpia el token de la autorización retirando el texto "Bearer " de la cuerda
  ''' </summary>
  ''' <param name="token">Token de Bearer completo (Ej: "Bearer xyz789zyx")</param>
  ''' <returns>Token Puro (Ej: "xyz789zyx")</returns>
  <Runtime.CompilerServices.Extension>
  Public Function OnlyToken(token As String) As String
    If token Is Nothing Then Return Nothing
    ' "Bearer abc|def" gives "abc": the last space-separated word is taken, then the part before
    ' the first "|".
    Return token.Split(" ").Last.Split("|").First
  End Function

#End Region

  ''' <summary>
  ''' Devuelve un objeto que implementa la interfaz IExpression(Of <paramref name="argType"/>), 
  ''' descrito a partir de la cuerda que representa una expresión de Código
  ''' </summary>
  ''' <param name="argType">Tipo genérico que determina la interfaz IExpression(Of <paramref name="argType"/>)</param>
  <Runtime.CompilerServices.Extension>
  Public Function ToExpressionOf(expr As String, argType As Type) As IExpression
    ' Closes the open generic IExpression(Of ) over argType and creates an instance from the
    ' parsed expression.
    Return _
      GetType(IExpression(Of )).MakeSpecificType(argType).CreateFrom(expr.ToExpression(Nothing), Nothing)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function IsHierarchicalCsv(text As String) As Boolean
    ' Any line starting with a space or a tab marks the text as hierarchical.
    Return text.Lines.Any(Function(l) l.StartsWith(" ") OrElse l.StartsWith(vbTab))
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function NullIfZero(num As Integer?) As Integer?
    If Not num.HasValue Then Return Nothing
    ' Qualified so that the Integer overload in Sydadex.Sql is called. Unqualified, the name binds
    ' to this module's NullIfZero and recurses.
    Return Sydadex.Sql.ExtensionesDeString.NullIfZero(num.Value)
  End Function

  ''' <summary>
  ''' Elimina el Datatype en los interpolated data (Ej: $"{item:string}" > $"{item}")
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function RemoveDataTypeInStringInterpoled(path As String) As String
    ' Only tokens with a colon change: "{item:string}" becomes "{item}", and "{a}" is untouched.
    ' Null gives an empty string.
    Const NOMBRE = "\{([^:}]+):[^}]+\}"
    Const REEMPLAZO = "{$1}"
    Return Regex.Replace(path.EmptyIfNull, NOMBRE, REEMPLAZO)
  End Function

  ''' <summary>
  ''' Codifica una cuerda para ser usada como valor de un parámetro [PARAM]. 
  ''' </summary>
  ''' <param name="singleParamValue">Valor del parametro (no incluye endpoint, ni &amp;, =, ? u otros)</param>
  ''' <returns>Cuerda válida como valor de parámetro</returns>
  <Runtime.CompilerServices.Extension>
  Public Function UrlQueryParameterEncode(singleParamValue As String) As String
    ' Spaces become "+" here, unlike EscapeUrlDataString, which writes "%20".
    Return Net.WebUtility.UrlEncode(singleParamValue)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToQueryStatement(renreVo As String, Optional description As String = Nothing) As IQueryStatement
    ' The description is set only when one is given. A statement that is not a query throws with
    ' the localized message.
    Dim sentence = renreVo.ToStatement
    If TypeOf sentence Is IQueryStatement Then
      If description IsNot Nothing Then sentence.Description = description
      Return DirectCast(sentence, IQueryStatement)
    Else
      Throw New SydadexException(Language.Literals.InstructionNotASELECTStatement)
    End If
  End Function

  ''' <summary>
  ''' Devuelve True si la PATH es un PATH válido para un FileInfo. No comprueba su existencia
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function IsFileInfo(filename As String) As Boolean
    ' Only checks that a FileInfo can be built from the text.
    Return filename.TryToFileInfo IsNot Nothing
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToDataTable(cadena As String) As DataTable
    ' The XML must produce at least one table; the first one is returned.
    Return cadena.ToDataSet.Tables(0)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function EnUnaLinea(renreVo As String) As String
    Return renreVo.InOneLine
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToStringContent(text As String, contentType As MimeType, Optional encoding As Text.Encoding = Nothing) As Http.StringContent
    Return New Http.StringContent(text.EmptyIfNull, encoding, contentType.DescriptionAttribute)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToDataSet(cadena As String) As DataSet
    Dim data As New DataSet
    ' Without an inline schema, ReadXml infers tables and columns from the XML.
    data.ReadXml(New IO.StringReader(cadena))
    Return data
  End Function

  ''' <summary>
  ''' Divide el Texto en líneas de una longitud parecida. Es útil para mostrar un portapapeles sin tener espacios
  ''' </summary>
  ''' <param name="linesCount">Número de líneas a las que dividir</param>
  <Runtime.CompilerServices.Extension>
  Public Function SplitAsSameSizedLines(text As String, linesCount As Integer) As List(Of String)
    ' The target length is the trimmed length divided by linesCount and rounded by CInt, so 100
    ' characters in 3 lines gives 33. Lines break only at spaces, so the number of lines returned
    ' can differ from linesCount.
    text = text.Trim
    If linesCount <= 1 OrElse String.IsNullOrEmpty(text) Then Return {text}.ToList
    Return text.ToSameSizedLines(CInt(text.Length / linesCount)).Lines
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToSameSizedLines(text As String, targetLineLength As Integer) As String
    text = text.Trim

    If targetLineLength <= 1 OrElse String.IsNullOrEmpty(text) Then Return text

    ' Greedy: words are added until the line reaches the target, so lines may be longer than it.
    ' With "aa bb cc dd" and target 5, "aa" is too short, "aa bb" reaches 5 and is closed, and
    ' then "cc dd" follows. A final short line is still kept.
    Dim words As String() = text.Split(" "c)  ' Dividimos el texto en palabras

    ' Crear una lista para almacenar las nuevas líneas
    Dim lines As New List(Of String)
    Dim currentLine As New List(Of String)
    For Each word As String In words
      ' Añadimos la palabra actual a la línea
      currentLine.Add(word)
      Dim newLine As String = currentLine.JoinSpace

      ' Si la longitud de la línea es igual o mayor al objetivo, guardamos la línea y creamos una nueva
      If newLine.Length >= targetLineLength Then
        lines.Add(newLine)
        currentLine.Clear()
      End If
    Next

    ' Si al final quedó una línea incompleta, la añadimos también
    If currentLine.Count > 0 Then lines.Add(currentLine.JoinSpace)

    Return lines.JoinLines
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function GetFileLocation(originalFile As IWithSourceLocation, path As String, engine As Sydadex.Sql.ISharedContext) As FileLocation
    ' A path relative from the file, with a known source, is combined with the source file's
    ' folder. Otherwise resolution goes through ToFileLocation, which handles absolute addresses
    ' and the project directory.
    Dim source = originalFile.SourceFileLocation
    If path.IsRelativeFromFile AndAlso source IsNot Nothing Then
      Return source.Cast(Of FileLocation).ParentDirectory.Combine(path)
    Else
      Return path.ToFileLocation(engine)
    End If
  End Function


  <Runtime.CompilerServices.Extension>
  Public Function TryToFileLocation(path As String) As FileLocation
    Return [Try](Function() ToFileLocation(path), Nothing)
  End Function

  ''' <summary>
  ''' Devuelve un fichero a partir de una path absoluta
  ''' </summary>
  ''' <param name="path">Ruta que tratar</param>
  <Runtime.CompilerServices.Extension>
  Public Function ToFileLocation(path As String) As FileLocation
    ' With no engine, only absolute paths resolve; relative ones give Nothing.
    Return path.ToFileLocation(Nothing)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToFileLocation(path As String, engine As Sydadex.Sql.ISharedContext) As FileLocation
    ' The URI is computed before the empty check, and TryToAbsoluteUri swallows its own errors. A
    ' file URI becomes a FileInfo-based location, and any other absolute URI goes through the URI
    ' conversion. A relative path loses its leading slash and is combined with the project
    ' directory of the engine's EtlEnvironment. Without an engine, or when the environment is not
    ' an EtlEnvironment, relative paths give Nothing.
    Dim absoluteURI = path.TryToAbsoluteUri

    If path.IsNullOrEmpty Then Return Nothing

    If absoluteURI IsNot Nothing AndAlso absoluteURI.IsFile Then
      Return path.ToFileInfo.ToFileLocation
    ElseIf absoluteURI IsNot Nothing Then
      Return absoluteURI.ToFileLocation(engine)
    Else
      Dim etlEnv = engine?.Environment.[TryCast](Of EtlEnvironment)
      Dim base = etlEnv?.ProjectDirectory
      If base Is Nothing Then
        Return Nothing
      Else
        Return base.Combine(path.TrimStartingSlash)
      End If
    End If
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function GetDirectoryLocation(originalFile As IWithSourceLocation, path As String, engine As EngineContext) As IDirectoryLocation
    Dim source = originalFile.SourceFileLocation
    ' Makes the same choice as GetFileLocation, but produces a directory.
    If path.IsRelativeFromFile AndAlso source IsNot Nothing Then
      Return source.Cast(Of FileLocation).ParentDirectory.CombineDirectory(path)
    Else
      Return path.ToDirectoryLocation(engine)
    End If
  End Function


  <Runtime.CompilerServices.Extension>
  Public Function TryToDirectoryLocation(path As String) As IDirectoryLocation
    Return [Try](Function() ToDirectoryLocation(path), Nothing)
  End Function

  ''' <summary>
  ''' Devuelve un PATH sin necesidad de revisar si es absoluto o relativo
  ''' </summary>
  <Runtime.CompilerServices.Extension>
  Public Function ToDirectoryLocation(path As String) As IDirectoryLocation
    Return path.ToDirectoryLocation(Nothing)
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function ToDirectoryLocation(path As String, engine As EngineContext) As IDirectoryLocation
    ' Absolute paths go through their URI, and relative ones are combined with the project
    ' directory. Without an engine or environment the result is Nothing.
    If path Is Nothing Then
      Return Nothing
    ElseIf path.IsAbsolutePath Then
      Return path.ToAbsoluteUri.ToDirectoryLocation(engine)
    Else
      Dim base = engine?.EtlEnvironment?.ProjectDirectory
      Return base?.CombineDirectory(path.TrimStartingSlash)
    End If
  End Function

  ''' <summary>
  ''' Extrae el contenido de la cadena que está entrecomillado con " y "
  ''' </summary>
  ''' <param name="cadena">Cadena con " y "</param>
  ''' <returns>"ABC " > "ABC"</returns>
  <Runtime.CompilerServices.Extension>
  Public Iterator Function ExtraeContenidoEntrecomillado(cadena As String) As IEnumerable(Of String)
    ' The text between each pair of double quotes is yielded. Text outside quotes is ignored, and
    ' the text after an unclosed final quote is discarded. Quoted x and y in "a", x, "b", y give x
    ' and y, and an empty pair gives an empty string.
    Dim result As Text.StringBuilder = Nothing
    For Each c In cadena
      If c = """"c And result Is Nothing Then
        result = New Text.StringBuilder
      ElseIf c = """"c And result IsNot Nothing Then
        Yield result.ToString
        result = Nothing
      Else
        result?.Append(c)
      End If
    Next
  End Function

  ''' <summary>
  ''' Extrae las variables del Filename. Una variable aparece mediante '{' y '}'. Ej $"Sales-{year}" tiene la variable 'year'
  ''' </summary>
  ''' <param name="pattern">Cadena (generalmente un filename) de la que extraer las variables</param>
  <Runtime.CompilerServices.Extension>
  Public Iterator Function InferVariables(pattern As String) As IEnumerable(Of String)
    ' Collects what lies between "{" and "}", so "Sales-{year}-{month}" gives "year" and "month".
    ' A "{" inside an open variable is kept as part of its name.
    Dim result As Text.StringBuilder = Nothing
    For Each c In pattern
      If c = "}"c Then
        Yield result.ToString
        result = Nothing
      ElseIf result IsNot Nothing Then
        result.Append(c)
      ElseIf c = "{"c Then
        result = New Text.StringBuilder
      End If
    Next
  End Function

End Module
