Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Error texts, one dictionary per language keyed by code. Both levels compare
''' case-insensitively.
''' </summary>
Public NotInheritable Class ErrorCatalog

	''' <summary>
	''' Last fallback when the UI language has no entry for a code.
	''' </summary>
	Public Const DefaultLanguage As String = "es"

	' Prefijo de los archivos markdown incrustados: "Crono.Sql.Errors.<Idioma>.<Codigo>.md".
	Private Const ResourcePrefix As String = "Crono.Sql.Errors."

	''' <summary>
	''' Lazy in its default mode runs Load once, even with concurrent first callers. An
	''' exception thrown by Load is cached and rethrown on every later access.
	''' </summary>
	Private Shared ReadOnly Catalog As New Lazy(Of Dictionary(Of String, Dictionary(Of String, ErrorInfo)))(AddressOf Load)

	Private Sub New()
	End Sub

	''' <summary>
	''' Metadatos del error para el <paramref name="code"/> y la cultura indicada
	''' (cae por defecto a <see cref="DefaultLanguage"/>). Devuelve <c>Nothing</c>
	''' si el código es nulo o no está registrado.
	''' </summary>
	Public Shared Function GetInfo(code As String, Optional culture As CultureInfo = Nothing) As ErrorInfo

		' No hay nada que buscar.
		If code Is Nothing Then
			Return Nothing
		End If

		'Se obtiene el idioma de la cultura y, si no, el idioma por defecto
		Dim primaryLanguage As String = (If(culture, CultureInfo.CurrentUICulture)).TwoLetterISOLanguageName
		' Tries the UI language first, then Spanish. For example, under en-US with only
		' es/CSQL0201 present, the Spanish entry is returned.
		For Each language In {primaryLanguage, DefaultLanguage}
			Dim langCatalog As Dictionary(Of String, ErrorInfo) = Nothing
			Dim info As ErrorInfo = Nothing
			If Catalog.Value.TryGetValue(language, langCatalog) AndAlso langCatalog.TryGetValue(code, info) Then
				Return info
			End If
		Next

		Return Nothing
	End Function

	''' <summary>Todas las entradas de un idioma (o vacío si no está cargado).</summary>
	Public Shared Function AllInfos(Optional language As String = DefaultLanguage) As IEnumerable(Of ErrorInfo)
		Dim res As Dictionary(Of String, ErrorInfo) = Nothing
		' The language is matched case-insensitively, so "ES" finds the same entries as "es".
		If Catalog.Value.TryGetValue(language, res) Then
			Return res.Values
		Else
			Return Enumerable.Empty(Of ErrorInfo)()
		End If
	End Function

	''' <summary>
	''' Carga perezosa (una vez al primer uso) de todos los recursos
	''' "Crono.Sql.Errors.[idioma].[Codigo].md" incrustados en la biblioteca.
	''' </summary>
	Private Shared Function Load() As Dictionary(Of String, Dictionary(Of String, ErrorInfo))
		Dim dll = GetType(ErrorCatalog).Assembly
		Dim res = New Dictionary(Of String, Dictionary(Of String, ErrorInfo))(StringComparer.OrdinalIgnoreCase)
		' Resource names look like Crono.Sql.Errors.en.CSQL0201.md. The prefix and suffix
		' checks are case-sensitive.
		For Each name In dll.GetManifestResourceNames.Where(
				Function(n) n.StartsWith(ResourcePrefix) AndAlso n.EndsWith(".md"))
			Dim parts = name.Substring(ResourcePrefix.Length).Split("."c)
			' Only names with exactly three parts (language, code, md) are loaded. Names with
			' extra dots are skipped without error.
			If parts.Length = 3 Then
				Dim [Language] = parts(0)
				Dim Code = parts(1)
				Dim text As String
				Using sw = New StreamReader(dll.GetManifestResourceStream(name))
					text = sw.ReadToEnd
				End Using
				If Not res.ContainsKey([Language]) Then
					res.Add([Language], New Dictionary(Of String, ErrorInfo)(StringComparer.OrdinalIgnoreCase))
				End If
				' Add throws on a duplicate code within one language, for example two files
				' differing only in case. Load then fails, and so does every later catalog
				' access.
				res([Language]).Add(Code, ErrorInfo.Parse(Code, text))
			End If
		Next
		Return res
	End Function

End Class
''' <summary>
''' Entry parsed from one markdown file. It is immutable once built.
''' </summary>
Public Class ErrorInfo
	Private Sub New(code As String, title As String, description As String, examples As IReadOnlyList(Of String), markdown As String)
		Me.Code = code
		Me.Title = title
		Me.Description = description
		Me.Examples = examples
		Me.Markdown = markdown
	End Sub
	Public ReadOnly Property Code() As String
	Public ReadOnly Property Title() As String
	Public ReadOnly Property Description() As String

	''' <summary>Secciones <c>sql</c> del documento, útiles para tests y documentación.</summary>
	Public ReadOnly Property Examples() As IReadOnlyList(Of String)

	Public ReadOnly Property Markdown() As String

	''' <summary>Versión corta (Título. Descripción), sin placeholders.</summary>
	Public ReadOnly Property Summary() As String
		Get
			' For example, Title "Table not found" and Description "Check the name" give
			' "Table not found. Check the name".
			If Not String.IsNullOrEmpty(Description) Then
				Return $"{Title}. {Description}"
			End If
			Return Title
		End Get
	End Property

	''' <summary>
	''' Sustituye los placeholders posicionales (<c>{0}</c>, <c>{1}</c>...) del
	''' <paramref name="text"/> con los <paramref name="args"/>. La sustitución
	''' se hace en caliente y admite cambio de idioma en runtime
	''' (<see cref="CultureInfo.CurrentCulture"/>).
	''' </summary>
	''' <remarks>
	''' <para>Si el numero de argumentos es incorrecto o faltan, el mensaje
	''' no se rompe, se augmenta con un sufijo con los argumentos visibles.</para>
	''' </remarks>
	Friend Shared Function FormatText(text As String, args As Object()) As String
		' With no arguments the text is returned untouched, so any literal braces stay as
		' written.
		If args Is Nothing OrElse args.Length = 0 Then
			Return text
		End If
		Try
			Return String.Format(CultureInfo.CurrentCulture, text, args)
		Catch ex As FormatException
			' A bad template, or a placeholder past the end of args, lands here. For example,
			' "{2}" with two args gives "text {2} (a, b)".
			Return $"{text} ({String.Join(", ", args)})"
		End Try
	End Function

	''' <summary>Índices (ordenados) de los placeholders que contiene el Summary.</summary>
	Friend Function Placeholders() As IEnumerable(Of Integer)
		' For example, "{1} then {0} then {1}" gives 0, 1.
		Dim res = From m As Match In Regex.Matches(Summary, "\{(\d+)\}")
							Select i = CInt(m.Groups(1).Value)
							Distinct
							Order By i
		Return res
	End Function

	Friend Shared Function Parse(code As String, markdown As String) As ErrorInfo
		Dim title As String = Nothing
		Dim descriptionLines As New List(Of String)
		Dim emptyLine As Boolean = False
		Dim examples As New List(Of String)
		Dim currentCode As List(Of String) = Nothing
		Dim isSqlBlock As Boolean = Nothing
		' Splits on LF and then drops CR, so LF and CRLF files parse the same way.
		For Each line In markdown.Split(ControlChars.Lf).Select(Function(x) x.TrimEnd(ControlChars.Cr))
			' Inside a fenced block every line is kept verbatim until the closing fence. Lines
			' starting with # there are not headings.
			If currentCode IsNot Nothing Then
				'Bloque ```
				If line.StartsWith("```") Then
					If isSqlBlock Then
						' Only blocks tagged sql become examples. Their lines are rejoined
						' with CRLF, whatever the file used.
						examples.Add(String.Join(vbCrLf, currentCode).Trim)
					End If
					currentCode = Nothing
				Else
					currentCode.Add(line)
				End If
			ElseIf line.StartsWith("```") Then
				currentCode = New List(Of String)
				isSqlBlock = line.Substring(3).Trim.Equals("sql", StringComparison.OrdinalIgnoreCase)
				' Any fence closes the description, so text after it is never added.
				emptyLine = True
			ElseIf title Is Nothing Then
				' Lines before the first "# " heading are ignored. For example, "# CSQL0201
				' Table not found" gives the title "Table not found".
				If line.StartsWith("# ") Then
					title = line.Substring(2).Trim
					If title.StartsWith(code & " ") Then
						title = title.Substring(code.Length + 1).Trim
					End If
				End If
			ElseIf line.StartsWith("#") Then
				' Any later heading also closes the description.
				emptyLine = True
			ElseIf Not emptyLine Then
				' The description is the first paragraph after the title. Leading blank lines
				' are skipped, the first blank line after text ends it, and its lines are
				' joined with single spaces.
				If line.Trim <> "" Then
					descriptionLines.Add(line.Trim)
				ElseIf descriptionLines.Any Then
					emptyLine = True
				End If
			End If
		Next
		' Title is Nothing when the file has no "# " line.
		Return New ErrorInfo(code, title, String.Join(" ", descriptionLines), examples, markdown)
	End Function

End Class
