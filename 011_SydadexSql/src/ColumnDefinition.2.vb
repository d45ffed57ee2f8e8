''' <summary>
''' Groups a column's data type expression, properties and constraints, and refuses construction
''' only when all three are missing. Code renders the parts that are present in a fixed order (type,
''' then properties, then constraints), trimming properties and constraints, and joins them with
''' single spaces. For example, a type rendering INT and constraints rendering NOT NULL give "INT
''' NOT NULL".
''' </summary>
Class ColumnDefinition : Inherits ScriptNode
    Public Sub New(ByVal dataTypeExpression As DataTypeExpression, ByVal properties As ColumnProperties, ByVal constraints As ColumnConstraints)
        If dataTypeExpression Is Nothing And properties Is Nothing And constraints Is Nothing Then Throw New ScriptException("Si no existe expresión de tipo de datos las propiedades o restricciones deberían figurar en la columna")
        Me.DataTypeExpression = dataTypeExpression
        Me.Properties = properties
        Me.Constraints = constraints
    End Sub
    Friend Overrides Function Code(ByVal config As Config) As SqlString
        Dim lista As New List(Of String)
        If Not IsNothing(Me.DataTypeExpression) Then lista.Add(Me.DataTypeExpression.Code(config))
        If Me.Properties IsNot Nothing Then lista.Add(Properties.Code(config).Trim)
        If Me.Constraints IsNot Nothing Then lista.Add(Constraints.Code(config).Trim)
        Return String.Join(" ", lista)
    End Function
    Friend DataTypeExpression As DataTypeExpression
    Friend Properties As ColumnProperties
    Friend Constraints As ColumnConstraints
End Class
