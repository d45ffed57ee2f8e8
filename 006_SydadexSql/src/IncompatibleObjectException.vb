'Opción A) Expresión Algebráica

Public Class IncompatibleObjectException
	Inherits CodedException

	'Opción B) Columna
	'   Uso de una tabla inadecuada en una columna

	Private _Column As ICronoColumn
	Public ReadOnly Property Column() As ICronoColumn
		Get
			Return _Column
		End Get
	End Property
	Private _Table As ITable
	Public ReadOnly Property Table() As ITable
		Get
			Return _Table
		End Get
	End Property

	Public Sub New(expr As IExpression)

		' The expression's RenreVo text fills placeholder {0} of CSQL0205. A Nothing
		' expression leaves that placeholder empty.
		MyBase.New("CSQL0205", expr?.RenreVo)

	End Sub

	Public Sub New(column As ICronoColumn, table As ITable)

		' column must not be Nothing, because its Alias is read. table may be Nothing, which
		' leaves {1} empty.
		MyBase.New("CSQL0206", column.Alias, table?.TableAlias)
		_Column = column
		_Table = table


	End Sub


End Class
