' Describes one table column, built from a row of a provider's COLUMNS schema table and paired
' with the TablaInfo that owns it. Name, type, nullability, position and sizes are read straight
' from the row. Key, identity, index and foreign key questions are answered by matching this
' column's name against the owning table's lazily loaded collections, so the first such call can
' run a database query. Descripcion and LongDescription combine these values into readable text.
Imports System.Data.Common
Imports Sydadex.Sql
Imports System.Text

Public Class CampoInfo

	Implements IFieldInfo

	Private ReadOnly Row As DataRow
	Private ReadOnly Table As TablaInfo

	Friend Sub New(r As DataRow, table As TablaInfo)
		Me.Row = r
		Me.Table = table
	End Sub

	''' <summary>
	''' Exact, case-sensitive name match against the table's primary key list; the first call for a
	''' table loads that list through a query.
	''' </summary>
	Public Function IsPK() As Boolean
		Return Table.PrimaryKey.Contains(Name)
	End Function

	''' <summary>
	''' Obtiene o devuelve un <c>Boolean</c> indicando si el campo es clave foránea.
	''' </summary>
	Public ReadOnly Property IsFK As Boolean
		Get
			Return Table.ForeignKeys.IsFK(Name)
		End Get
	End Property

	Public ReadOnly Property Name As String Implements IFieldInfo.Name
		Get
			Return CStr(Row("COLUMN_NAME"))
		End Get
	End Property

	''' <summary>
	''' Unlike the public DataType function, the interface value comes from GetDataTypeWithLength,
	''' so it can include size information.
	''' </summary>
	Private ReadOnly Property IFieldInfo_DataType As String Implements IFieldInfo.DataType
		Get
			Return DatabaseInfo.GetDataTypeWithLength(Row)
		End Get
	End Property

	Public Function IsIndex() As Boolean
		Return Table.Indexes.IsIndex(Name)
	End Function

	''' <summary>
	''' Prefers TYPE_NAME; otherwise DATA_TYPE is used only when it holds text, so "varchar" yields
	''' "varchar", a numeric code such as 12 yields "unknown", DBNull yields an empty string and a
	''' missing column yields "unknown".
	''' </summary>
	Public Function DataType() As String
		Dim result As String
		Const sinTipo As String = "unknown"
		If Me.Row.Table.Columns("TYPE_NAME") IsNot Nothing Then
			result = CStr(Me.Row("TYPE_NAME"))
		Else
			Dim columnDataType = "DATA_TYPE"
			If Me.Row.Table.Columns(columnDataType) Is Nothing Then
				result = sinTipo
			ElseIf Me.Row.IsNull(columnDataType) Then
				result = String.Empty
			ElseIf Not Me.Row(columnDataType).ToString.IsNumericString Then
				result = Me.Row(columnDataType).ToString
			Else
				result = sinTipo
			End If
		End If

		Return result
	End Function

	''' <summary>
	''' Only an explicit "NOT NULL" counts as non-nullable, so the empty result returned when no
	''' nullability column has a value reports the field as nullable.
	''' </summary>
	Private ReadOnly Property IFieldInfo_IsNullable As Boolean Implements IFieldInfo.IsNullable
		Get
			Return (Me.IsNullable() <> "NOT NULL")
		End Get
	End Property

	Public ReadOnly Property IsIdentity As Boolean Implements IFieldInfo.IsIdentity
		Get
			Return Table.IdentityColumns.Contains(Name)
		End Get
	End Property

	''' <summary>
	''' IS_NULLABLE is read as a Boolean when the column is typed so, otherwise as text where only
	''' "NO" means not nullable; NULLABLE is the fallback, and an empty string is returned when both
	''' are DBNull.
	''' </summary>
	Public Function IsNullable() As String
		Dim result As String
		Const esNullable As String = "NULL"
		Const noEsNullable As String = "NOT NULL"
		If Not Me.Row.IsNull("IS_NULLABLE") Then
			If Me.Row.Table.Columns("IS_NULLABLE").DataType Is GetType(Boolean) Then
				result = If(CBool(Me.Row("IS_NULLABLE")), esNullable, noEsNullable)
			Else
				result = If(Me.Row("IS_NULLABLE").ToString = "NO", noEsNullable, esNullable)
			End If
		ElseIf Not Me.Row.IsNull("NULLABLE") Then
			result = If(CBool(Me.Row("NULLABLE")), esNullable, noEsNullable)
		Else
			result = String.Empty
		End If
		Return result
	End Function

	Public Function OrdinalPosition() As Integer
		Return DatabaseInfo.GetIntegerFieldValue(Row, "ORDINAL_POSITION")
	End Function

	Public Function CharLongitud() As Integer
		Dim result = DatabaseInfo.GetIntegerFieldValue(Row, New String() {"COLUMN_SIZE", "CHARACTER_MAXIMUM_LENGTH"})
		Return result
	End Function

	Public Function NumericPrecision() As Integer
		Dim result = DatabaseInfo.GetDataTypeNumericPrecision(Row)
		Return result
	End Function

	Public Function NumericEscala() As Integer
		Dim result = DatabaseInfo.GetDataTypeDecimalsCount(Row)
		Return result
	End Function

	''' <summary>
	''' For a primary key column Id of type int that rejects nulls this yields "Id(PK, int, NOT
	''' NULL)".
	''' </summary>
	Public Function Descripcion() As String
		Dim sb = New StringBuilder(Name)
		sb.Append("(")
		If IsPK() Then sb.Append("PK, ")
		sb.Append(DataType()).Append(", ")
		sb.Append(IsNullable()).Append(")")
		Return sb.ToString
	End Function

	''' <summary>
	''' The first line is the name with type, identity and nullability, followed by the SQL
	''' description of any index containing this column, then one line per foreign key on it.
	''' </summary>
	Public Function LongDescription() As String
		Dim lines As New List(Of String)
		lines.Add(ExtensionesDeFieldInfo.NameWithDataType(Me))
		Dim colIndex = Me.Table.Indexes.GetTableIndexOf(Me.Name)
		If colIndex IsNot Nothing Then
			lines.Add(colIndex.SqlDescription)
		End If
		Dim fks = Table.ForeignKeys.ForeignKeysOf(Me.Name).ToList()
		If fks.IsNotNullOrEmpty Then
			fks.ForEach(
				Sub(fk)
					lines.Add(ExtensionesDeIForeignKey.SqlDescription(fk))
				End Sub)
		End If
		Return lines.JoinLines()
	End Function

End Class
