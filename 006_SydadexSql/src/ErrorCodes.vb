''' <summary>
''' Holds the structured error codes as string constants, grouped by hundreds: CSQL01xx for lexing,
''' parsing and syntax errors, CSQL02xx for validation errors and CSQL0300 for a bad password. The
''' private constructor prevents instances, so the class only gives names to codes. Each code is the
''' key that ErrorCatalog.GetInfo looks up among the embedded markdown entries for the current or
''' default language. CodedException falls back to showing the bare code as its message when no
''' entry is found. The exceptions in this document pass literal strings such as "CSQL0204" and
''' "CSQL0300", which equal ColumnError and BadPassword here.
''' </summary>
Public NotInheritable Class ErrorCodes

	Public Const SyntaxError As String = "CSQL0100"
	Public Const LexicalError As String = "CSQL0101"
	Public Const UnterminatedComment As String = "CSQL0102"
	Public Const InternalParserError As String = "CSQL0103"
	Public Const MissingSemicolonWithoutFrom As String = "CSQL0104"
	Public Const InvalidColumnAlias As String = "CSQL0105"
	Public Const ObsoleteSelectFile As String = "CSQL0106"
	Public Const NotSingleStatement As String = "CSQL0107"
	Public Const UnclosedInterpolation As String = "CSQL0108"
	Public Const SelectIntoNotSupported As String = "CSQL0109"
	Public Const ObsoleteAsyncWorkflow As String = "CSQL0110"
	Public Const ObsoleteParallelWorkflow As String = "CSQL0111"
	Public Const ReservedWordAsColumnAlias As String = "CSQL0112"
	Public Const SyntaxErrorNearReservedWord As String = "CSQL0113"
	Public Const ObsoleteKeyMarkInColumnDefinition As String = "CSQL0114"

	' Errores de validacion
	Public Const MissingMergeKeys As String = "CSQL0200"
	Public Const TableNotFound As String = "CSQL0201"
	Public Const IncompatibleColumns As String = "CSQL0202"
	Public Const RecursiveDefinition As String = "CSQL0203"
	Public Const ColumnError As String = "CSQL0204"
	Public Const IncompatibleObjectsInExpression As String = "CSQL0205"
	Public Const IncompatibleColumnAndTable As String = "CSQL0206"
	Public Const WrongArgumentCount As String = "CSQL0207"
	Public Const InsertWithKeys As String = "CSQL0208"
	Public Const KeyNotInSource As String = "CSQL0209"
	Public Const DuplicatedKeyDefinition As String = "CSQL0210"
	Public Const MissingCombineKeys As String = "CSQL0211"
	Public Const MissingCompareKeys As String = "CSQL0212"
	Public Const MissingDeleteKeys As String = "CSQL0213"
	Public Const IndexPrimaryKey As String = "CSQL0214"
	Public Const DuplicatedUniqueConstraint As String = "CSQL0215"
	Public Const TopUsingOptionWindow As String = "CSQL0216"
	Public Const SnowflakeOuterJoin As String = "CSQL0217"
	Public Const UnnecessaryWindowModifier As String = "CSQL0218"

	Public Const BadPassword As String = "CSQL0300"

	Private Sub New()
	End Sub

End Class
