''' <summary>
''' Script nodes for parameter definitions. ParameterIdentifier renders one parameter from its name,
''' an optional data type, an optional default and an output flag, building on each part's Code.
''' DefaultValue wraps the default expression and renders exactly as that expression. WithoutLogger
''' emits the fixed WITHOUT LOGGER clause.
''' </summary>
Friend Class WithoutLogger
    Inherits ScriptNode

    Public Sub New()

    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return "WITHOUT LOGGER"
    End Function

End Class

Friend Class DefaultValue
    Inherits ScriptNode

    Friend ReadOnly Expression As Expression
    Public Sub New(e As Expression)
        Me.Expression = e
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return Expression.Code(config)
    End Function
End Class

Friend Class ParameterIdentifier
    Inherits ScriptNode
    Implements ISqlVariable

    Friend ReadOnly DefaultValue As DefaultValue
    Private ReadOnly Variable As VariableName
    Private ReadOnly DataType As DataType
    Private ReadOnly EsOutput As Boolean

    Public Sub New(nombreParametro As VariableName, tipo As DataType, predeterminado As DefaultValue, esOutput As Boolean)
        Variable = nombreParametro
        DataType = tipo
        DefaultValue = predeterminado
        Me.EsOutput = esOutput
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If DataType Is Nothing Then Return Variable.Code(config)
        Dim ret As String = $"{ Variable.Code(config)} { DataType.Code(config)}"
        If DefaultValue IsNot Nothing Then
            ret = ret & "=" & DefaultValue.Code(config)
        End If

        If EsOutput Then ret &= " OUTPUT"
        Return CType(ret, SqlString)
    End Function

    ''' <summary>
    ''' Name, DataType1 and Expression expose the parameter as a read-only ISqlVariable, and every
    ''' setter throws NotImplementedException.
    ''' </summary>
    Public Property Name() As String Implements ISqlVariable.Name
        Get
            Return Variable.Name
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Private Property DataType1 As String Implements ISqlVariable.DataType
        Get
            Return DataType.CodeRenreVo
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Expression As IExpression Implements ISqlVariable.Expression
        Get
            ' The null-conditional access yields Nothing when the parameter has no default.
            Return DefaultValue?.Expression
        End Get
        Set(value As IExpression)
            Throw New NotImplementedException()
        End Set
    End Property
End Class
