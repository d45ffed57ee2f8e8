Imports Sydadex.Sql

<SDL("SEARCH PARAMETER")>
Public Class ApiSearchParameter

    Public Property Name As String
    Public Property ColumnName As String
    <NoSerialize>
    Public ReadOnly Property IsText As Boolean
        Get
            Return {ScalarDataType.String, ScalarDataType.Date}.Contains(DataType)
        End Get
    End Property
    Public Property [DataType] As ScalarDataType = ScalarDataType.String
    Public Property DefaultOperator As OperatorType = OperatorType.Equal

    ''' <summary>
    ''' Obtiene la expresión que filtra por el parámetro. Si no hay valores que aplicar al filtro, devuelve nothing
    ''' </summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks>El filtro se produce en función de los valores incluidos en <paramref name="values"/> de tal manera que:
    ''' <list type="bullet">
    ''' <item>Si el parámetro está presente más de una vez, o bien una sola vez pero con más de un valor, se aplica la condición IN</item>
    ''' <item>Si el parámerto está presente una única vez con un único valor, se aplica el símbolo = o el que se indique en Format</item>
    ''' <item>En el resto de casos (no está presente, está presente pero sin valor), no se aplica la condición</item>
    ''' </list>
    ''' </remarks>
    Friend Function GetPredicateExpression(values As IEnumerable(Of String)) As IExpression
        Dim valueCondition As String = Nothing

        If Not values.IsEmpty Then
            Dim vals = values.Select(Function(v) If(Me.IsText, v.CronoSerialize, v))
            If values.Count = 1 Then
                valueCondition = $"{Me.ColumnName}={vals.Single}"
            Else
                valueCondition = $"{Me.ColumnName} IN ({vals.JoinComma})".NoTranslate
            End If
        End If

        If valueCondition Is Nothing Then
            Return Nothing
        Else
            Return valueCondition.ToExpression(Nothing)
        End If
    End Function

End Class
