''' <summary>
''' Renders name=value in a script and applies the value to an object's property by reflection.
''' </summary>
Friend Class Assignment
    Inherits ScriptNode
    Private ReadOnly PropertyName As PropertyName
    Public Value As ScriptNode

    Public Sub New(f As PropertyName)
        Me.PropertyName = f
    End Sub

    Public Sub New(name As String, value As br)
        Me.New(New PropertyName(name))
        Me.Value = value
    End Sub

    Public Function NodeValue(config As Config) As Object
        Return Value.NodeValue(config)
    End Function

    Public Function NodeValue() As Object
        Return Value.NodeValue()
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If ValueList() IsNot Nothing Then
            Dim sb As New Text.StringBuilder
            sb.Append($"{PropertyName.Code(config)}=")
            Dim c = ValueList.Code(config)
            ' A single-line list stays on the same line as "=". A multi-line list ends with a line
            ' break.
            If c.SQL.Lineas.Count = 1 Then
                sb.Append(c)
            Else
                sb.AppendLine(c)
            End If
            Return sb.ToString
        End If

        ' Strategy lists are wrapped in parentheses, with the body indented one level.
        If TypeOf Value Is StrategyList Then
            Dim sb As New Text.StringBuilder
            sb.Append($"{PropertyName.Code(config)}=")
            sb.AppendLine("(")
            sb.AppendLine(Value.Code(config).Tabulado)
            sb.AppendLine(")")
            Return sb.ToString
        End If

        If TypeOf Value Is StatementList Then
            ' Statement lists are parenthesized, then the whole block is indented and moved to the
            ' next line, so "=" is followed by a line break.
            Dim s = $"({ vbCrLf}{Value.Code(config).Tabulado}{vbCrLf}){vbCrLf}"
            s = vbCrLf + s.Tabulado
            Return $"{PropertyName.Code(config)}={s}"
        End If

        If Value IsNot Nothing Then
            Dim strValue = Value.Code(config).TrimCrLf
            ' Multi-line values start on a new indented line after "=".
            If strValue.Lineas.Count <> 1 Then
                strValue = vbCrLf + strValue.Tabulado
            End If
            Return $"{PropertyName.Code(config)}={strValue}"
        End If

        ' With no value, only the bare property name is rendered.
        Return PropertyName.Code(config)
    End Function

    Public Function Name() As String
        Return PropertyName.Name
    End Function

    ''' <summary>
    ''' The text of the value when it is a bare name: an identifier (no variable), or a name that is
    ''' no SDL type (the parser reads s.region as a type name); else Nothing.
    ''' </summary>
    Private Function NameRead() As String
        If TypeOf Value Is ObjectTypeName Then
            Dim name = DirectCast(Value, ObjectTypeName).Name
            Return If(name.DeserializationSdlType Is Nothing, name, Nothing)
        End If
        Dim id = If(TryCast(Value, IdentifierValue), TryCast(TryCast(Value, Expression)?.ExpressionUnaryContent, IdentifierValue))
        Return If(id Is Nothing OrElse id.IsVariable, Nothing, id.Name)
    End Function

    Private Function ValueList() As ListValue
        Return TryCast(Value, ListValue)
    End Function

    Friend Sub [Set](tipo As Type, instancia As Object, config As Config)
        ' Dictionary targets receive the value through AddIfNotExists instead of reflection.
        If TypeOf instancia Is Dictionary Then
            CType(instancia, Dictionary).AddIfNotExists(Name, NodeValue(config), config)
            Return
        End If


        ' A property the SDL type lacks is looked up on the object made (a program's fuller class
        ' under the same SDL name, such as a catalog's own settings).
        Dim p As Reflection.PropertyInfo = If(tipo.GetPropertyByName(Name), instancia?.GetType.GetPropertyByName(Name))

        If p Is Nothing Then
            ' For an unknown property, this falls back to the single property marked
            ' CustomAssigmentsAttribute. If more than one is marked, SingleOrDefault throws. If
            ' none is marked, the value is dropped.
            Dim propDic = instancia.GetType.GetPropertiesWithAttribute(Of CustomAssigmentsAttribute).SingleOrDefault

            If propDic IsNot Nothing Then
                ' The marked dictionary is created on first use when it is still null.
                If propDic.IsNull(instancia) Then
                    propDic.Set(instancia, propDic.InvokeConstructor())
                End If
                Dim col As IDictionary = propDic.GetValue(instancia)
                Dim valueType As Type = col.GetType.GetGenericArguments.FirstOrDefault
                Dim v = NodeValue(config)
                ' For a generic dictionary type, the value is converted with CreateFrom to its
                ' first generic argument.
                If valueType IsNot Nothing Then
                    v = valueType.CreateFrom(v, Nothing)
                End If
                ' IDictionary.Add throws if the name is already present.
                col.Add(Name, v)
            End If

            Return
        End If

        Dim newValue As Object
        ' A generic object value assigned to an XDocument property is converted through
        ' ToCmlElement rather than NodeValue.
        If TypeOf Me.Value Is GenericObjectValue AndAlso p.PropertyType Is GetType(Xml.Linq.XDocument) Then
            newValue = Me.Value.Cast(Of GenericObjectValue)().ToCmlElement(config).ToXDocument
        ElseIf p.PropertyType Is GetType(IExpression) AndAlso NameRead() IsNot Nothing Then
            ' A column reference is written as its identifier (SydadexConvert.SydadexSerialize), so an
            ' identifier read into an expression is that column reference, not a text.
            newValue = ExpressionSerializer.ToExpression(NameRead)
        Else
            newValue = NodeValue(config)
        End If

        p.SetSmart(instancia, newValue, config)
    End Sub

End Class
