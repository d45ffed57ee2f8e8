' Represents a data type in a parsed script and renders it as text. It is built from a text
' literal, which is emitted unchanged, or from a type name with zero, one (size) or two (scale,
' precision) parameters and an optional ARRAY suffix. NumParams records which constructor ran, and
' both Code and the nullable metadata properties branch on it. The Is* predicates classify the
' type by substring tests on its name, and DefaultValueNotNullable uses them to pick a fallback
' value.
Partial Class DataType
	Inherits ScriptNode
	Private ReadOnly TextLiteral As TextValue	'VARCHAR('este texto')
	''' <summary>
	''' Integer.MaxValue here marks a (max) length; Code checks for it before the single-parameter
	''' form.
	''' </summary>
	Private ReadOnly Size As Integer = 1
	Private ReadOnly Scale As Integer = 0
	Private ReadOnly Precision As Integer = 0
	''' <summary>
	''' Set to 1 by the size constructor and 2 by the scale/precision constructor; it stays 0 for a
	''' bare name or a literal.
	''' </summary>
	Private ReadOnly NumParams As Integer = 0
	Private ReadOnly Array As TypeArray
	
	Friend Function Name() As String
		Return TypeName?.Name
	End Function

	Friend Sub New(literal As TextValue)
		Me.TextLiteral = literal
	End Sub

	Friend Sub New(nombre As TypeName, typeArray As TypeArray)
		Me.TypeName = nombre
		Array = typeArray
	End Sub

	Friend Sub New(nombre As TypeName, theSize As Integer, typeArray As TypeArray)
		Me.New(nombre, typeArray)
		NumParams = 1
		Me.Size = theSize
	End Sub

	''' <summary>
	''' Has a value only for a string-like name built with one parameter; otherwise the getter ends
	''' without a Return and yields Nothing.
	''' </summary>
	Friend ReadOnly Property CharMaxLenght As Integer?
		Get
			If IsString And NumParams = 1 Then Return Size
		End Get
	End Property

	Friend ReadOnly Property NumericScale As Integer?
		Get
			If Not CharMaxLenght.HasValue And NumParams > 0 Then Return Size + Scale
		End Get
	End Property

	''' <summary>
	''' Only the two-parameter constructor sets Precision, so other types report Nothing.
	''' </summary>
	Friend ReadOnly Property NumericPrecision As Integer?
		Get
			If NumParams = 2 Then Return Precision
		End Get
	End Property

	Friend Sub New(nombre As TypeName, theScale As Integer, miPrecision As Integer, typeArray As TypeArray)

		Me.New(nombre, typeArray)
		NumParams = 2

		Me.Scale = theScale
		Me.Precision = miPrecision

	End Sub

	Public ReadOnly Property IsAutoincrement As Boolean
		Get
			Return Name() IsNot Nothing AndAlso (Name().EsEquivalente("autoincrement"))
		End Get
	End Property

	Friend Overrides Function Code(config As Config) As SqlString

		Dim cad As String = String.Empty

		' Every rendering below except the text literal gets this suffix after the type text.
		If Array IsNot Nothing Then
			cad = " " & Array.Code(config)
		End If

		If TextLiteral IsNot Nothing Then
			Return TextLiteral.Code(config)

		ElseIf config.IsSql AndAlso (config.Dialect = SqlDialect.Postgres OrElse config.Dialect = SqlDialect.DuckDB) AndAlso TypeName IsNot Nothing AndAlso TypeName.NetType IsNot GetType(Object) AndAlso Not (IsAutoincrement AndAlso NumParams = 0) Then
			' PostgreSQL and DuckDB spell the types their own way (datetime is timestamp, nvarchar(max) text...).
			Dim arg1 = If(NumParams = 0, 0, If(Size = Integer.MaxValue, -1, If(NumParams = 2, Scale, Size)))
			' arg1 is -1 for max, the scale when there are two parameters, and the size otherwise;
			' e.g. (10,2) passes 10 and 2, and nvarchar(max) passes -1 and Nothing.
			Return $"{TypeName.DialectFullName(config.Dialect, arg1, If(NumParams = 2, CType(Precision, Integer?), Nothing))}{cad}"
		ElseIf Size = Integer.MaxValue Then
			Return $"{Name()}(max){cad}"
		ElseIf NumParams = 1 Then
			Return $"{Name()}({Size}){cad}"
		ElseIf NumParams = 2 Then
			Return $"{Name()}({Scale},{Precision}){cad}"
		Else
			' A bare autoincrement skips the dialect branch above and comes out as int for SQL
			' output; other outputs keep its own name.
			If IsAutoincrement = True And config.IsSql Then
				Return $"int{cad}"
			End If
			Return $"{Name()}{cad}"
		End If


	End Function

	Public ReadOnly Property IsDate As Boolean
		Get
			Return Name().EsEquivalente("date")
		End Get
	End Property

	Public ReadOnly Property IsDateTime As Boolean
		Get
			Return Name().EsEquivalente("datetime")
		End Get
	End Property

	Public ReadOnly Property IsInteger As Boolean
		Get
			' bigint, smallint and tinyint also match.
			Return Name().Contains("int")
		End Get
	End Property


	Public ReadOnly Property IsString As Boolean
		Get
			Return Name().ToUpper.ContainsAny("CHAR", "TEXT")
		End Get
	End Property


	Public ReadOnly Property IsBoolean As Boolean
		Get
			Return Name.ToUpper = "BIT"
		End Get
	End Property


	Public ReadOnly Property IsNumber As Boolean
		Get
			Return (IsInteger Or Name().ToUpper.ContainsAny("NUMERIC", "TEXT", "FLOAT", "REAL"))
		End Get
	End Property


	''' <summary>
	''' The first check that matches decides: numeric, then boolean, then string; any other type
	''' gives Nothing.
	''' </summary>
	Public ReadOnly Property DefaultValueNotNullable
		Get
			If IsNumber Then
				Return 0
			ElseIf IsBoolean Then
				Return False
			ElseIf IsString Then
				Return String.Empty
			End If
			Return Nothing
		End Get
	End Property

End Class
