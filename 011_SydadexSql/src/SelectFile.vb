''' <summary>
''' Turns delimited text from an embedded string, a URL or a file into a row source. In SQL mode
''' each data line becomes a SELECT of literals, and these are chained with UNION ALL; otherwise the
''' FILE clause is written back with its options. Lines is read once and cached. The separator,
''' column names, column count and numeric-column flags are all derived from it, and the separator
''' is guessed from the first line when none is given.
''' </summary>
Class SelectFile
	Inherits ScriptNode
	Implements CustomSelect

	Private ReadOnly ResourceCsv As String
	Private Property Filename As String

	''' <summary>
	''' ResourceCsv must be set first because the guessed separator and the columns are derived from
	''' CSV; the guess is then stored in Separador.
	''' </summary>
	Friend Sub New(csvText As String)
		ResourceCsv = csvText
		WithColumnNames = True
		Separador = SeparadorEfectivo
		Lineas(CSV).First.Split(CChar(Separador))
		Columns = New ColumnsClause(ColumnNames.Select(Function(s)
															Return New Column(s)
														End Function))
	End Sub

	Public Sub New(nombreFichero As StringValue, withColumnsNames As Boolean, separadorIndicado As StringValue)
		Filename = nombreFichero.Cadena
		If separadorIndicado IsNot Nothing Then
			Separador = separadorIndicado.Cadena
		End If
		WithColumnNames = withColumnsNames
	End Sub

	Private _Columns As ColumnsClause
	Public Property Columns As ColumnsClause Implements CustomSelect.Columns
		Get
			' Built lazily from ColumnNames when no one has assigned it.
			If _Columns Is Nothing Then
				_Columns = New ColumnsClause(ColumnNames.Select(Function(s)
																	Return New Column(s)
																End Function))
			End If
			Return _Columns
		End Get
		Set(ByVal value As ColumnsClause)
			_Columns = value
		End Set
	End Property

	Private ReadOnly Separador As String
	Private ReadOnly WithColumnNames As Boolean

	Private _Filas As IEnumerable(Of String)
	Private ReadOnly Property CSV As String
		Get
			Dim elTexto As String
			' Read anew on each access, while Lines caches the result. Embedded text wins over
			' Filename, an absolute URI is downloaded, and anything else must be an existing file
			' or FileNotFoundException is thrown.
			If ResourceCsv IsNot Nothing Then
				elTexto = ResourceCsv
			Else
				If Filename.IsValidAbsoluteUri Then
					elTexto = Filename.ToUri.DownloadString(0)
				Else
					Dim fi = Filename.TryToFileInfo
					If fi Is Nothing OrElse Not fi.Exists Then
						Throw New IO.FileNotFoundException("El fichero no existe:" & Filename, Filename)
					End If
					elTexto = fi.ReadAllText
				End If
			End If
			Return elTexto
		End Get
	End Property

	Private ReadOnly Property Lines As IEnumerable(Of String)
		Get
			If _Filas Is Nothing Then
				' Trailing whitespace is trimmed and blank lines are dropped, so a line of only
				' spaces never counts as a row.
				_Filas = Lineas(CSV).
					Select(Function(s)
							   Return New With {s, .x = s.TrimEnd}
						   End Function).
					Where(Function(a) Not String.IsNullOrEmpty(a.x)).
					Select(Function(a) a.x).
					ToList
				' A line of exactly --- ends a preamble: it and everything before its first
				' occurrence are discarded, so notes, ---, a;b leaves only a;b.
				If _Filas.Contains("---") Then
					_Filas = _Filas.SkipWhile(Function(s)
												  Return s <> "---"
											  End Function).Skip(1).ToList
				End If
			End If
			Return _Filas
		End Get
	End Property

	Private ReadOnly Property SeparadorEfectivo As String
		Get
			Dim elSeparador As String
			If Separador IsNot Nothing Then
				elSeparador = Separador
			Else
				' The sentinel means not yet guessed, since Nothing is itself a valid outcome
				' meaning no candidate separator fits.
				If _SeparadorEfectivo = "???" Then
					' Candidates are ranked by how many fields they split the first line into, and
					' those giving one field are dropped; the first whose field count matches on
					' every line wins. E.g. a first line x;y;z gives three fields for ; and one
					' for the rest, so ; is chosen if every row also has three.
					Dim seps As List(Of String) =
						{vbTab, "|", ";", ","}.Select(Function(c)
														  Return New With {c, .num = Lines.First.SplitConsiderandoComillas(c).Count}
													  End Function).
						OrderByDescending(Function(a)
											  Return a.num
										  End Function).
						Where(Function(a)
								  Return a.num <> 1
							  End Function).
						Select(Function(a)
								   Return a.c
							   End Function).
						ToList
					_SeparadorEfectivo = seps.Where(Function(sep As String)
														Return Lines.ToList.TrueForAll(Function(s)
																						   Return s.SplitConsiderandoComillas(sep).Count = Lines.First.SplitConsiderandoComillas(sep).Count
																					   End Function)
													End Function).FirstOrDefault
				End If
				elSeparador = _SeparadorEfectivo
			End If
			Return elSeparador
		End Get
	End Property
	Private _SeparadorEfectivo As String = "???"

	Private Function NumColumnas() As Integer
		' No separator found means each whole line is a single column.
		If SeparadorEfectivo Is Nothing Then
			NumColumnas = 1
		Else
			Dim fila = Lines.First
			NumColumnas = fila.Split(CChar(SeparadorEfectivo)).Count
		End If
	End Function

	Private EsNumerico As List(Of Boolean)

	Private Function EsNumericaColumna(pos As Integer) As Boolean
		' Computed once for all columns: a column counts as numeric only if every data row, header
		' excluded, holds a number there. pos is 1-based.
		If EsNumerico Is Nothing Then
			EsNumerico = New List(Of Boolean)
			Dim numcols = NumColumnas()
			For col = 1 To numcols
				Dim c = col - 1
				Dim filas = Lines
				If WithColumnNames Then
					filas = filas.Skip(1)
				End If
				Dim ss As List(Of String) = filas.Select(Function(fila)
															 Return Items(fila).ElementAt(c)
														 End Function).ToList
				EsNumerico.Add(ss.TrueForAll(Function(item)
												 Return Maths.IsNumeric(item)
											 End Function))
			Next
		End If
		Return EsNumerico(pos - 1)
	End Function

	''' <summary>
	''' Por ahora solo substituye ' por ''
	''' </summary>
	Private Function SqlEncode(s As String) As String
		Return s.Replace("'", "''")
	End Function

	Private Iterator Function SelectsIndividuales(config As Config) As IEnumerable(Of String)
		Dim target As String = Nothing
		Dim todoEnUnaLinea = True
		Dim aPartirDeAqui = Lines
		If Me.WithColumnNames Then
			aPartirDeAqui = aPartirDeAqui.Skip(1)
		End If
		' With no data rows, SELECT NULL per named column WHERE 1=0 still gives the column names
		' with zero rows.
		If aPartirDeAqui.Count = 0 Then
			Yield String.Format("SELECT {0} WHERE 1=0", ColumnNames.Select(Function(col)
																			  Return $"NULL {col.EncorchetaSiToca}"
																		  End Function).JoinComma)
			Return
		End If
		For Each fila In aPartirDeAqui
			Dim parte As New Text.StringBuilder
			Dim valores As New List(Of String)

			For Each item In Me.Items(fila)
				Dim pos = valores.Count + 1
				Dim valor As String
				If Me.EsNumericaColumna(pos) Then
					' Each value is parsed both invariantly and with the current culture, and the
					' result nearer zero is kept. E.g. where . is a group separator, 1.5 reads as
					' 15 under the current culture and as 1.5 invariantly, so 1.5 is written; for
					' -1.5 Max keeps -1.5.
					Dim nroneg = Double.Parse(item, Globalization.CultureInfo.InvariantCulture)
					Dim norpos = Double.Parse(item)
					If nroneg > 0.0 Then
						valor = Math.Min(nroneg, norpos).ToString(Globalization.CultureInfo.InvariantCulture.NumberFormat)
					Else
						valor = Math.Max(nroneg, norpos).ToString(Globalization.CultureInfo.InvariantCulture.NumberFormat)
					End If
				Else
					valor = $"'{Me.SqlEncode(item)}'"
				End If
				' Only the first SELECT carries column aliases, because UNION ALL takes result
				' names from its first branch.
				If todoEnUnaLinea Then
					valor = String.Format("{0} {1}", valor, ColumnNames.ElementAt(pos - 1).EncorchetaSiToca)
				End If
				valores.Add(valor)
			Next
			todoEnUnaLinea = False
			target = String.Format("SELECT {0}", String.Join(",", valores))
			Yield target
		Next
	End Function

	Public ReadOnly Property ColumnNames As IEnumerable(Of String)
		Get
			If Me.WithColumnNames Then
				Return Lines.First.SplitConsiderandoComillas(Me.SeparadorEfectivo).Select(Function(s)
																							  Return s.SinComillas
																						  End Function).ToList
			Else
				' Without a header, columns are named c1, c2 and so on up to NumColumnas.
				Return Enumerable.Range(1, NumColumnas).Select(Function(i) "c" & i)
			End If
		End Get
	End Property

	Private Iterator Function Items(fila As String) As IEnumerable(Of String)
		If Me.NumColumnas = 1 Then
			Yield fila
		Else
			For Each item In fila.SplitConsiderandoComillas(Me.SeparadorEfectivo)
				Yield item.SinComillas
			Next
		End If
	End Function

	Friend Overrides Function Code(config As Config) As SqlString
		Dim sql As String
		If config.IsSql Then
			Me.Filename = Me.Filename?.Replace(config.Context)
			Return String.Join(vbCrLf & "UNION ALL ", SelectsIndividuales(config))
		Else
			' Outside SQL mode the source clause is reproduced, and SEPARATOR appears only when
			' one was given explicitly, not when it was guessed.
			sql = If(WithColumnNames, "FILE WITH COLUMN NAMES '{0}'", "FILE '{0}'")
			If Separador Is Nothing Then
				Return String.Format(sql, Filename)
			Else
				sql &= " SEPARATOR '{1}'"
				Return String.Format(sql, Filename, Separador)
			End If
		End If
	End Function
End Class
