''' Clausula que se agrega a las referencias a columnas en un select para indicar la función de agregación.
Class Bundle
    Inherits ScriptNode
    ''' <summary>
    ''' Picks the SelectCode branch; None means the column is emitted bare and included in GROUP BY.
    ''' </summary>
    Friend ReadOnly BundleType As BundleType
    Friend ReadOnly FunctionName As String

    Sub New(functionName As String)
        ' Chains to the type constructor so BundleType is Function before the name is stored.
        Me.New(BundleType.Function)
        Me.FunctionName = functionName
    End Sub
    Sub New(bundleType As BundleType)
        Me.BundleType = bundleType
    End Sub
    Friend Overrides Function Code(config As Config) As SqlString
        If BundleType = BundleType.Function Then
            Return $"BUNDLE FUNCTION {FunctionName}"
        Else
            ' Other types print their enum name upper-cased, e.g. Calculate gives BUNDLE
            ' CALCULATE.
            Return $"BUNDLE {BundleType.ToString.ToUpper}"
        End If
    End Function

    Public ReadOnly Property Remove As Boolean
        Get
            Return BundleType = BundleType.Remove
        End Get
    End Property
    Public ReadOnly Property Calculated As Boolean
        Get
            Return BundleType = BundleType.Calculate
        End Get
    End Property
    Public ReadOnly Property IncludeInGroupBy As Boolean
        Get
            Return BundleType = BundleType.None
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el codigo de este Bundle en un selectDef
    ''' </summary>
    Public Function SelectCode(column As Column, config As Config) As String
        Dim name As String = column.AliasEncorchetado(config)
        ' Description of CountDistinctFunctionName, matched against FunctionName to choose the
        ' count(DISTINCT) form.
        Dim fn = GetType(CountDistinctFunctionName).GetDescription
        ' Cases are tested top to bottom, so Remove (returning Nothing) and None win before any
        ' function test.
        Select Case True
            Case Remove : Return Nothing
            Case IncludeInGroupBy : Return name
            Case BundleType = BundleType.Function AndAlso FunctionName.EsEquivalente(fn)
                Return $"count(DISTINCT {name}) AS {name}"
            Case BundleType = BundleType.Function
                Dim strField As String = FunctionName
                ' With function sum and alias name n this gives sum(n) AS n.
                Return $"{strField}({name}) AS {name}"
            Case BundleType = BundleType.Calculate
                Return $"{column.SqlExpressionCode(config)} AS {name}"
            Case Else
                Throw New NotImplementedException
        End Select
    End Function

    Function Validate(col As Column) As Bundle
        ' A Calculate bundle on a non-calculated column becomes a new None bundle; any other
        ' pairing keeps this instance.
        If Calculated And Not col.IsCalculated Then Return New Bundle(BundleType.None)
        Return Me
    End Function
End Class
