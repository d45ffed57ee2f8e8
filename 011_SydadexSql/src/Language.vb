Imports System.Globalization
''' <summary>
''' Contiene cadenas con listas de palabras reservadas en el ámbito del dialecto
''' </summary>
Public MustInherit Class Language
  Implements IStatic


  ''' <summary>
  ''' Nombre del atributo incorporado por el framework
  ''' </summary>
  Public Const DataSydadexAttribute = "data-sydadex"

  ''' <summary>
  ''' Conjunto de procedimientos que se utilizan en tiempo de transpolación para procesar los procedimientos internos
  ''' </summary>
  Private Shared _SydadexViews As StringList
  ''' <summary>
  ''' Conjunto de procedimientos que se utilizan en tiempo de transpolación para procesar los procedimientos internos
  ''' </summary>
  Public Shared ReadOnly Property SydadexViews As StringList
    Get
      If _SydadexViews Is Nothing Then
        Dim solo_vistas = EmbeddedResources.Terminals.TrimEnd.Lineas.Where(Function(f) f.Contains("$"))
        Dim l = New StringList(TableFilteredResultSet.CronoViewNames)
        l.AddRange(solo_vistas)
        ' Names that appear both in CronoViewNames and in the resource are kept once, and the
        ' list is then sorted.
        _SydadexViews = New StringList(l.Distinct.Ordered)
      End If
      Return _SydadexViews
    End Get
  End Property
  ''' <summary>
  ''' Conjunto de palabras reservadas en el lenguaje de consultas Sydadex
  ''' </summary>
  Private Shared _SydadexKeywords As StringList
  ''' <summary>
  ''' Conjunto de palabras reservadas en el lenguaje de consultas Sydadex
  ''' </summary>
  Public Shared ReadOnly Property SydadexKeywords As StringList
    Get
      If _SydadexKeywords Is Nothing Then
        ' Lines containing "$", "(", "{" or "}" are excluded, and the "$" lines are the views. The
        ' remaining lines are split on spaces into single upper-case words.
        Dim l = EmbeddedResources.Terminals.TrimEnd.Lineas.Where(Function(f) Not f.ContainsAny("$({}")) _
                                                                    .Select(Function(f) f.Split(" "c)) _
                                                                    .UnionMany _
                                                                     .ToUpper

        _SydadexKeywords = New StringList(l.Distinct.Ordered)
      End If
      Return _SydadexKeywords
    End Get
  End Property
  ''' <summary>
  ''' Conjunto de palabras reservadas y funciones del lenguaje Sql que no son palabras reservadas de Sydadex
  ''' </summary>
  Private Shared _SqlKeywords As StringList
  ''' <summary>
  ''' Conjunto de palabras reservadas y funciones del lenguaje Sql que no están en la lista de terminales del Dialecto
  ''' </summary>
  Public Shared ReadOnly Property SqlKeywords As StringList
    Get
      If _SqlKeywords Is Nothing Then
        ' Only the first field of each line is kept, in upper case, so that it matches the
        ' upper-case SydadexKeywords. Entries of several words stay whole here, unlike in
        ' SqlServerKeywords.
        _SqlKeywords = EmbeddedResources.SqlKeywords.TrimEnd.Lineas.Skip(1) _
                                                           .Select(Function(line) New With {line, .word = line.Split(";"c).First.ToUpper}) _
                                                           .Where(Function(a) Not SydadexKeywords.Contains(a.word)) _
                                                           .Select(Function(a) a.word) _
                                                           .ToList _
                                                           .Distinct _
                                                           .Ordered _
                                                           .ToStringList
      End If
      Return _SqlKeywords
    End Get
  End Property

  ''' <summary>
  ''' Devuelve la cadena de palabras reservada del motor seleccionado
  ''' </summary>
  ''' <param name="type"></param>
  ''' <returns></returns>
  Public Shared Function SqlServerKeywords(type As String) As StringList
    ' Each resource line after the header is read as "word;engine;...", and a line with fewer than
    ' two fields makes ElementAt(1) throw. Entries of several words are split, so "ORDER BY" adds
    ' ORDER and BY. The result is not cached, so every call reads the resource again.
    Dim l = EmbeddedResources.SqlKeywords.TrimEnd.Lineas.Skip(1) _
                                                         .Select(Function(line) New With {line, .word = line.Split(";"c).First.ToUpper}) _
                                                         .Select(Function(a) New With {a, .wordType = a.line.Split(";"c).ElementAt(1)}) _
                                                         .Where(Function(a) Not SydadexKeywords.Contains(a.a.word) And a.wordType = type) _
                                                         .Select(Function(a) a.a.word.Split(" "c)) _
                                                         .UnionMany _
                                                         .ToList _
                                                         .Distinct _
                                                         .Ordered _
                                                         .ToStringList
    Return l
  End Function
  Private Shared _SqlServerRealKeywords As StringList
  ''' <summary>
  ''' Lista negra de palabras válidas en SqlServer, Oracle y MySql, que no lo son en otros lenguajes de Base de Datos
  ''' </summary>
  ''' <returns></returns>
  Public Shared ReadOnly Property SqlServerRealKeywords As StringList
    Get
      If _SqlServerRealKeywords Is Nothing Then
        ' The engine name must match the second field of the resource lines exactly.
        _SqlServerRealKeywords = SqlServerKeywords("SqlServer")
      End If
      Return _SqlServerRealKeywords
    End Get
  End Property
  Private Shared __WordsThatNeedsBrackets As ConcurrentStringSet
  Public Shared Property _WordsThatNeedsBrackets As ConcurrentStringSet
    Get
      Return __WordsThatNeedsBrackets
    End Get
    Set(value As ConcurrentStringSet)
      __WordsThatNeedsBrackets = value
    End Set
  End Property

  ''' <summary>
  ''' Lista de palabras que deberán estar entre corchetes a la hora de generar el sql, si se van a usar
  ''' </summary>
  ''' <returns></returns>
  Public Shared ReadOnly Property WordsThatNeedsBrackets As ConcurrentStringSet
    Get
      ' The set is built only while it is Nothing. Assigning a set to the public
      ' _WordsThatNeedsBrackets replaces it and skips this build, and assigning Nothing makes the
      ' next read build it again.
      If _WordsThatNeedsBrackets Is Nothing Then
        _WordsThatNeedsBrackets = New ConcurrentStringSet

        _WordsThatNeedsBrackets.AddRange(SydadexFunctionNames)
        _WordsThatNeedsBrackets.AddRange(SqlServerRealKeywords)
        _WordsThatNeedsBrackets.AddRange(DataTypesNames)
        _WordsThatNeedsBrackets.AddRange(SystemFunctionVariables)
        _WordsThatNeedsBrackets.AddRange(SydadexKeywords.Where(Function(w) Not w.Contains(" ")))
        'así', aunque no son palabras reservadas, algunos motores prefieren que estén entre corchetes
        _WordsThatNeedsBrackets.Add("data") 'funcion de Mysql, palabra reservada en Oracle que se usa para nombre de tablas en esquema de datos
        _WordsThatNeedsBrackets.Add("incremental") 'funcion de Oracle, palabra reservada que se usa para nombre de tablas en esquema de datos
      End If
      Return _WordsThatNeedsBrackets
    End Get
  End Property
  Private Shared _SystemFunctionVariables As StringList
  ''' <summary>
  ''' Palabras reservadas no funcionales, p.e. getDate, que en algunos motores habrá que encerrar entre corchetes
  ''' </summary>
  Public Shared ReadOnly Property SystemFunctionVariables As StringList
    Get
      If _SystemFunctionVariables Is Nothing Then
        ' Only ArgumentlessFunctionName types that carry a DescriptionAttribute are included, and
        ' the description text is the word that is added.
        Dim sql = ConcreteTypes(GetType(ArgumentlessFunctionName)).Where(Function(t) t.HasAttribute(Of System.ComponentModel.DescriptionAttribute)).Select(Function(t) t.GetDescription).Ordered
        _SystemFunctionVariables = New StringList(sql)
      End If
      Return _SystemFunctionVariables
    End Get
  End Property
  Private Shared _SqlServerSpecificWords As StringList
  ''' <summary>
  ''' Lista de palabras que no son generales del SQL estándar, sino específicates de SQLServer
  ''' </summary>
  ''' <returns></returns>
  Public Shared ReadOnly Property SqlServerSpecificWords As StringList
    Get
      If _SqlServerSpecificWords Is Nothing Then
        ' Words already present in SydadexKeywords or SqlFunctionNames are left out of this list.
        _SqlServerSpecificWords = EmbeddedResources.SpecificSqlServer.Lineas.Ordered.Skip(1).Where(Function(w) Not SydadexKeywords.Contains(w) And Not SqlFunctionNames.Contains(w)).ToStringList
      End If
      Return _SqlServerSpecificWords
    End Get
  End Property

  Public Shared Function IsKnownFunctionName(name As String) As Boolean
    ' The split on dots respects brackets, so a qualified name such as dbo.getdate gives two
    ' segments and is never reported as known, even when its last segment is a known function.
    Dim segmentos = name.DividePorPuntosConsiderandoCorchetes
    name = segmentos.Last
    Return segmentos.Count = 1 AndAlso KnownFunctions.Contains(name)
  End Function
  ''' <summary>
  ''' Nombres de funciones reservadas del lenguaje Sydadex y del Sql a usar por el parser
  ''' </summary>
  Public Shared ReadOnly SqlFunctionNames As StringList = New StringList((EmbeddedResources.SqlFunctions.TrimEnd.Lineas.Skip(1)))
  ''' <summary>
  ''' Nombres de tipos del lenguaje, por ejemplo Integer, Date, Numeric(10,2)
  ''' </summary>
  Public Shared ReadOnly DataTypesNames As StringList = New StringList((EmbeddedResources.Datatypes.TrimEnd.Lineas.OrderBy(Function(s) s)))
  ''' <summary>
  ''' Funciones especiales propias de Sydadex
  ''' </summary>
  Public Shared ReadOnly SydadexFunctionNames As StringList = New StringList(CurrentDomain.Subclasses(Of FunctionName).Select(Function(t) New With {t, .name = t.GetDescription}).Where(Function(a) a.name IsNot Nothing).OrderBy(Function(a) a.name).Select(Function(a) If(a.name.Contains("$"), a.name, a.name.ToLower)))
  Private Shared _KnownFunctions As StringList
  ''' <summary>
  ''' Nombres de funciones Sql y propias de Sydadex, reconocidas por el parser
  ''' </summary>
  Public Shared ReadOnly Property KnownFunctions As StringList
    Get
      If _KnownFunctions Is Nothing Then
        _KnownFunctions = New StringList(SydadexFunctionNames.Concat(SqlFunctionNames).Distinct.Ordered)
      End If
      Return _KnownFunctions
    End Get
  End Property

  Public Shared Function ToNeutralForm(valor As Object) As String
    ' Nothing and DBNull both give "", the same text as an empty string value.
    If valor Is Nothing Or valor Is DBNull.Value Then Return ""
    ' Every numeric type goes through Double, and the invariant culture keeps "." as the decimal
    ' separator, so 1234.5 gives "1234.5" under any culture. Long or Decimal values with more
    ' digits than a Double holds come out rounded.
    If valor.GetType.IsNumericType Then Return CDbl(valor).ToString(CultureInfo.InvariantCulture)
    If TypeOf valor Is Date Then Return CDate(valor).Iso8601
    Return valor.ToString
  End Function

End Class
