''' <summary>
''' A list of parameter options that can be looked up by name. Lookup goes through GetExpression,
''' which takes the first item whose Name matches under EsEquivalente. GetOption then evaluates that
''' item's expression as T. The Dictionary property copies every item into a new map keyed by
''' OptionName.Name.
''' </summary>
Friend Class ParameterOptionList : Inherits ScriptNodeList(Of ParameterOption)

    Sub New(ByVal primero As ParameterOption)
        MyBase.New(primero)
    End Sub

    Function GetExpression(ByVal name As String) As Expression
        Return Items.Where(Function(p) p.Name.EsEquivalente(name)).FirstOrDefault?.Expression
    End Function

    Function GetOption(Of T)(ByVal name As String) As T
        ' When no option matches, the caller gets the default value of T, so it cannot tell a
        ' missing option from one set to that default.
        Dim expr = GetExpression(name)
        If expr Is Nothing Then
            Return GetType(T).DefaultValue
        Else
            Return expr.Evaluate(Of T)()
        End If
    End Function

    ''' <summary>
    ''' A new dictionary is built on every read, so changes made to it never reach the list.
    ''' </summary>
    ReadOnly Property Dictionary As StringDictionary(Of IExpression)
        Get
            Dim dict As New StringDictionary(Of IExpression)
            For Each item As ParameterOption In Me
                dict.Add(item.OptionName.Name, item.Expression)
            Next
            Return dict
        End Get
    End Property

End Class

Friend Class ParameterOptionName : Inherits Identifier

    Sub New(ByVal name As String)
        MyBase.New(IdentifierType.ParameterOption, name)
    End Sub

End Class
