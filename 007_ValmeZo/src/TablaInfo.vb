' Describes one table or view from a provider schema row and loads its details on demand. Names
' are read with fallbacks across the column names that different providers use. Columns, primary
' key, identity columns, foreign keys, indexes and constraints are fetched from the database on
' first access and cached in fields until OlvidaCampos or a Forget method clears them; the primary
' key and identity columns come from the same query. A failed load goes to ExcepcionSilenciosa and
' returns an empty array without caching, so the next access queries again.
Imports System.Data.Common
Imports System.IO
Imports Sydadex.Sql

Public Class TablaInfo

	Private ReadOnly row As DataRow
	Private ReadOnly Database As DatabaseInfo
	Private _Campos As IEnumerable(Of CampoInfo)
	Private _IdentityColumns As IEnumerable(Of String)

	Friend Sub New(db As DatabaseInfo, schemarow As DataRow)
		Database = db
		row = schemarow
	End Sub

	Friend Sub New(schemaRow As DataRow)
		Me.New(Nothing, schemaRow)
	End Sub

	Friend Function NombreCatalogo() As String
		' Several candidate column names are passed because providers name the catalog column
		' differently.
		Return DatabaseInfo.GetFieldValue(row, New String() {"TABLE_QUALIFIER", "TABLE_CATALOG", "TABLE_CAT"})
	End Function

	Public Function NombreEsquema() As String
		Return DatabaseInfo.GetFieldValue(row, New String() {"TABLE_SCHEMA", "TABLE_OWNER", "TABLE_SCHEM"})
	End Function

	Public Function NombreTabla() As String
		Return DatabaseInfo.GetFieldValue(row, "TABLE_NAME")
	End Function

	Public Function TipoTabla() As String
		Return DatabaseInfo.GetFieldValue(row, "TABLE_TYPE")
	End Function

	Public Function EsVista() As Boolean
		Return TipoTabla() = "VIEW"
	End Function

	''' <summary>
	''' With schema "dbo" and table "Clientes" both parts go through EncorchetaSiToca with no
	''' dialect and are joined by a dot; an empty schema returns the bare table name.
	''' </summary>
	Public Function NombreCompleto() As String

		If String.IsNullOrEmpty(NombreEsquema) Then
			Return NombreTabla()
		Else
			Dim dialect As SqlDialect = Nothing
			Return String.Format("{0}.{1}",
													 NombreEsquema.EncorchetaSiToca(dialect),
													 NombreTabla.EncorchetaSiToca(dialect))
		End If

	End Function

	''' <summary>
	''' Skips rows with no type or name, types starting with SYSTEM in any case, ACCESS TABLE and
	''' SYNONYM, the SYS, SYSTEM and CTXSYS schemas, and sysdiagrams; a TABLE_TYPE of "SYSTEM
	''' TABLE", for example, is skipped.
	''' </summary>
	Public Function Omitir() As Boolean
		If String.IsNullOrEmpty(TipoTabla) = True Or String.IsNullOrEmpty(NombreTabla()) Then
			Return True
		Else

			Dim omitirTipos = New String() {"ACCESS TABLE", "SYNONYM"}
			Dim omitirEsquemas = New String() {
				"SYS",
				"SYSTEM",
				"CTXSYS"}
			Return TipoTabla.ToUpper.StartsWith("SYSTEM") Or
					omitirTipos.Contains(TipoTabla) Or
					omitirEsquemas.Contains(NombreEsquema) Or
					NombreTabla() = "sysdiagrams"
		End If

	End Function

	''' <summary>
	''' Clears every cached collection so that each one is queried again on its next access.
	''' </summary>
	Public Sub OlvidaCampos()
		_Campos = Nothing
		_PrimaryKey = Nothing
		_IdentityColumns = Nothing
		ForgetFKs()
		ForgetIndexes()
		ForgetConstraints()
	End Sub

	Public Sub ForgetFKs()
		_ForeignKeys = Nothing
	End Sub

	Public Sub ForgetIndexes()
		_Indexes = Nothing
	End Sub

	Public Sub ForgetConstraints()
		_Constraints = Nothing
	End Sub

	Public ReadOnly Property Campos As IEnumerable(Of CampoInfo)
		Get
			If _Campos Is Nothing Then
				Using cn As DbConnection = Database.DataSource.CreateDbConnection
					Try
						' Restrictions follow the COLUMNS order of catalog, schema, table and
						' column; the final Nothing leaves the column unrestricted.
						Dim schemaTable = cn.GetSchema(
							"COLUMNS",
								New String() {NombreCatalogo().NullIfEmpty, NombreEsquema().NullIfEmpty, NombreTabla().NullIfEmpty, Nothing})
						Dim rows = schemaTable.Rows
						' The list is sorted by ordinal position and materialized with ToList, so
						' the cache holds a fixed list.
						Me._Campos = rows.Cast(Of DataRow) _
								.Select(Function(r) New With {.r = r, .c = New CampoInfo(r, Me)}) _
								.OrderBy(Function(a) a.c.OrdinalPosition) _
								.Select(Function(a) a.c).ToList
					Catch ex As Exception
						ex.ExcepcionSilenciosa
						Return New CampoInfo() {}
					End Try
				End Using
			End If
			Return _Campos
		End Get
	End Property

	Private _PrimaryKey As IEnumerable(Of String)

	Friend ReadOnly Property PrimaryKey As IEnumerable(Of String)
		Get
			If _PrimaryKey Is Nothing Then
				Try
					Using cn As DbConnection = Database.DataSource.CreateDbConnection
						' A rooted file path given as the database name is dropped, so that it
						' does not become part of the qualified table name.
						Dim db As String = cn.Database
						If Not String.IsNullOrEmpty(db) AndAlso Path.IsPathRooted(db) Then
							db = String.Empty
						End If
						' Empty parts are skipped: database "Ventas", schema "dbo" and table
						' "Clientes" give "Ventas.dbo.Clientes", and an empty schema gives
						' "Ventas.Clientes".
						Dim qq = String.Join(".", {db, NombreEsquema, NombreTabla}.Where(Function(s) String.IsNullOrEmpty(s) = False))
						' WHERE 1=0 returns no rows; the query only serves to read the reader's
						' schema table, whose columns are checked before use.
						Using cm As DbCommand = cn.CreateDbCommand($"SELECT * FROM {qq} WHERE 1=0")
							Using reader = cm.ExecuteReader(CommandBehavior.KeyInfo)
								Dim pk As IEnumerable(Of String) = New String() {}
								Dim tabla As DataTable = reader.GetSchemaTable
								If tabla.Columns.Contains("ColumnName") And tabla.Columns.Contains("IsKey") Then
									pk = tabla.Rows.Cast(Of DataRow) _
											.Where(Function(dr) CBool(dr("IsKey"))) _
											.Select(Function(dr) CStr(dr("ColumnName"))).ToList
								End If
								' Identity columns are filled as a side effect of this primary key
								' load.
								If tabla.Columns.Contains("ColumnName") AndAlso tabla.Columns.Contains("IsIdentity") Then
									Me._IdentityColumns = tabla.Rows.Cast(Of DataRow) _
											.Where(Function(dr) CBool(dr("IsIdentity"))) _
											.Select(Function(dr) CStr(dr("ColumnName"))).ToList
								Else
									Me._IdentityColumns = New String() {}
								End If
								cm.Cancel()
								Me._PrimaryKey = pk
							End Using
						End Using
					End Using
				Catch ex As Exception
					ex.ExcepcionSilenciosa
					Return New String() {}
				End Try
			End If
			Return _PrimaryKey
		End Get
	End Property

	Friend ReadOnly Property IdentityColumns As IEnumerable(Of String)
		Get
			If _IdentityColumns Is Nothing Then
				' Reading PrimaryKey is what fills _IdentityColumns; the value it returns is
				' discarded.
				Dim unused = PrimaryKey
			End If
			Return _IdentityColumns
		End Get
	End Property

	Private _ForeignKeys As IEnumerable(Of IForeignKey)

	Public ReadOnly Property ForeignKeys As IEnumerable(Of IForeignKey)
		Get
			If _ForeignKeys Is Nothing Then
				Try
					' The lookup uses only the table and schema names.
					Me._ForeignKeys = Database.DataSource.GetForeignKeysOfTable(NombreTabla, NombreEsquema)
				Catch ex As Exception
					ex.ExcepcionSilenciosa
					Return New IForeignKey() {}
				End Try
			End If
			Return _ForeignKeys
		End Get
	End Property

	Private _Indexes As IEnumerable(Of TableIndex)

	Public ReadOnly Property Indexes As IEnumerable(Of TableIndex)
		Get
			If _Indexes Is Nothing Then
				Try
					' Indexes and constraints also pass the database's dialect.
					Me._Indexes = Database.DataSource.GetIndexesOfTable(NombreTabla, NombreEsquema, Database.Dialect)
				Catch ex As Exception
					ex.ExcepcionSilenciosa
					Return New TableIndex() {}
				End Try
			End If
			Return _Indexes
		End Get
	End Property

	Private _Constraints As IEnumerable(Of TableConstraint)

	Public ReadOnly Property Constraints As IEnumerable(Of TableConstraint)
		Get
			If _Constraints Is Nothing Then
				Try
					Me._Constraints = Database.DataSource.GetConstraintsOfTable(NombreTabla, NombreEsquema, Database.Dialect)
				Catch ex As Exception
					ex.ExcepcionSilenciosa
					Return New TableConstraint() {}
				End Try
			End If
			Return _Constraints
		End Get
	End Property

	''' <summary>
	''' Returns the base type name followed by the qualified name from NombreCompleto.
	''' </summary>
	Public Overrides Function ToString() As String
		Return MyBase.ToString & " " & NombreCompleto()
	End Function

End Class
