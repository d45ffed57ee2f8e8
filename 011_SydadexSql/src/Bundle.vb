''' <summary>
''' Bundle turns a per-column bundle kind into SQL text. Code renders the clause itself. SelectCode
''' renders the column's select item: nothing for Remove, the bare alias for None, the named
''' function applied to the alias for Function, and the column's own SQL expression for Calculate.
''' Validate runs before SelectCode and turns Calculate into None for columns that are not
''' calculated.
''' </summary>
Friend Class Bundle
  Inherits ScriptNode




  Friend ReadOnly BundleType As BundleType
  Friend ReadOnly FunctionName As String

  Public Sub New(name As String)
    MyClass.New(BundleType.Function)
    Me.FunctionName = name
  End Sub


  Public Sub New(kind As BundleType)
    Me.BundleType = kind
  End Sub

  ''' <summary>
  ''' Function renders its name through EncorchetaSiToca. Other kinds render their enum member name
  ''' in upper case; for example, Calculate gives "BUNDLE CALCULATE".
  ''' </summary>
  Friend Overrides Function Code(config As Config) As SqlString
    Return If(Me.BundleType = BundleType.Function,
              $"BUNDLE FUNCTION {Me.FunctionName.EncorchetaSiToca}",
              $"BUNDLE {Me.BundleType.ToString.ToUpper}")
  End Function

  Public ReadOnly Property Remove As Boolean
    Get
      Return Me.BundleType = BundleType.Remove
    End Get
  End Property

  Public ReadOnly Property Calculated As Boolean
    Get
      Return Me.BundleType = BundleType.Calculate
    End Get
  End Property

  Public ReadOnly Property IncludeInGroupBy As Boolean
    Get
      Return Me.BundleType = BundleType.None
    End Get
  End Property

  ''' <summary>
  ''' Nothing signals that the column is left out. With function f and alias a the result is "f(a)
  ''' AS a". With Calculate it is the column's expression followed by "AS a".
  ''' </summary>
  Public Function SelectCode(column As Column, config As Config) As String
    Dim alias_ = column.AliasEncorchetado(config)

    If Me.Remove Then Return Nothing
    If Me.IncludeInGroupBy Then Return alias_

    If Me.BundleType = BundleType.Function Then
      Dim fnName = Me.FunctionName.EncorchetaSiToca
      Return $"{fnName}({alias_}) AS {alias_}"
    End If

    If Me.BundleType = BundleType.Calculate Then
      Return $"{column.SqlExpressionCode(config)} AS {alias_}"
    End If

    ' Reached only by a BundleType value other than the four handled above.
    Throw New NotImplementedException

  End Function

  ''' <summary>
  ''' A Calculate bundle on a non-calculated column comes back as a new None bundle, which
  ''' SelectCode renders as the plain alias. Every other case returns this same instance.
  ''' </summary>
  Public Function Validate(col As Column) As Bundle

    If Calculated And Not col.IsCalculated Then
      Return New Bundle(BundleType.None)
    Else
      Return Me
    End If

  End Function

End Class
