Partial Public Class Parameter

    ''' <summary>
    ''' The value the parameter gives its variable: a constant converted to the parameter's data
    ''' type; an expression, business item or unassigned value as it stands.
    ''' </summary>
    Public ReadOnly Property TypedValue As Object
        Get
            Dim v = Value?.Value
            If v Is Nothing OrElse TypeOf v Is DBNull OrElse Not IsConstant Then Return v
            Select Case DataType
                Case ParametersDataType.Numeric : Return CDec(v)
                Case ParametersDataType.Date : Return CDate(v)
                Case ParametersDataType.Boolean : Return CBool(v)
                Case ParametersDataType.String : Return CStr(v)
                Case Else : Return v
            End Select
        End Get
    End Property

End Class
