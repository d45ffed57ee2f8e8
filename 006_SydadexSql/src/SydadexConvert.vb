''' <summary>
''' Static helpers that serialize values to script text through per-type serializers. They also
''' build and transpile expressions, coerce values to Boolean and compare values. The property form
''' wraps the plain serializer, and CreateExpression and ToSql build on it in turn.
''' </summary>
Public MustInherit Class SydadexConvert : Implements IStatic

    Public Shared Function SydadexSerialize(ByVal valor As Object) As String
        ' A Nothing value gives Nothing, but a value with no serializer gives the literal text
        ' "NULL".
        If valor Is Nothing Then Return Nothing
        Dim serial As ISerializer = valor.GetType.GetSerializer(valor)
        If serial Is Nothing Then Return "NULL"
        Dim texto As String = Nothing
        ' Serialization runs inside LogTime.Log under a label naming the serializer type. The
        ' result is captured through the lambda.
        LogTime.Log(String.Format("Serialize ({0})", serial.GetType.ToString()), Sub() texto = serial.Serialize)
        Return texto
    End Function

    Friend Shared Function SydadexSerialize(ByVal propertyName As String, ByVal valor As Object) As String
        If valor Is Nothing Then Return Nothing
        Dim texto As String
        ' Column-name expressions are written as their column identifier rather than through the
        ' general serializer.
        If TypeOf valor Is ExpressionUnary AndAlso DirectCast(valor, ExpressionUnary).IsColumnName Then
            texto = DirectCast(valor, ExpressionUnary).ColumnIdentifier.SydadexSerialize()
        Else
            texto = SydadexSerialize(valor)
        End If
        If texto Is Nothing Then Return Nothing
        ' SQL code values are always put in parentheses, and "()" is used when their text is
        ' empty. Other multi-line text that does not start with "(" is moved onto an indented new
        ' line, so "a" vbCrLf "b" becomes "Name=" followed by a line break and the indented text.
        If valor.GetType.IsSqlCodeType And texto.IsNullOrEmpty Then
            texto = "()"
        ElseIf valor.GetType.IsSqlCodeType Then
            texto = "(" & vbCrLf & texto.Tabulado & vbCrLf & ")"
        ElseIf texto.HasMultipleLines AndAlso Not texto.StartsWith("(") Then
            texto = vbCrLf & texto.Tabulado
        End If
        Return String.Format("{0}={1}", propertyName.EncorchetaSiToca, texto)
    End Function

    ''' <summary>The older name of SydadexSerialize.</summary>
    Public Shared Function CronoSerialize(ByVal valor As Object) As String
        Return SydadexSerialize(valor)
    End Function

    Friend Shared Function CronoSerialize(ByVal propertyName As String, ByVal valor As Object) As String
        Return SydadexSerialize(propertyName, valor)
    End Function

    Friend Shared Function ToBoolean(ByVal obj As Object) As Boolean
        ' Strings count as true when they are not empty. Numbers count as true when they are not
        ' zero. Nothing and DBNull count as false, and any other object counts as true.
        If TypeOf obj Is Boolean Then Return obj
        If obj Is Nothing Then Return False
        If obj Is DBNull.Value Then Return False
        If TypeOf obj Is String Then Return Not obj.ToString.IsNullOrEmpty
        If obj.GetType.IsNumericType Then Return CDbl(obj) <> 0
        Return True
    End Function

    Public Shared Function Cast(Of T)(ByVal obj As Object) As T
        ' Relies on the language's implicit conversion from Object to T.
        Return obj
    End Function

    Public Shared Function ToExpression(Of T)(ByVal expr As Object) As IExpression(Of T)
        Return GetType(IExpression(Of )).MakeSpecificType(Of T)().CreateFrom(expr, Nothing)
    End Function

    Public Shared Function CreateExpression(ByVal valor As Object) As IExpression
        Dim texto As String
        If valor Is Nothing Then
            texto = "NULL"
        Else
            texto = SydadexSerialize(valor)
        End If
        ' Nothing becomes the NULL literal before parsing, so a null value still yields an
        ' expression.
        Return texto.ToExpression(Nothing)
    End Function

    Friend Shared Function ToSql(ByVal valor As Object, Optional ByVal dialect As SqlDialect = SqlDialect.SQLServer) As String
        If valor Is Nothing Then Return "NULL"
        ' Expressions are refused here because they must go through TranspileExpression instead.
        If TypeOf valor Is IExpression Then Throw New NotExpectedException("Se debe llamar a TranspileExpression")
        If valor.GetType.IsNetClass Then
            Return valor.ToString.EntrecomillaSimple
        ElseIf valor.GetType.IsNumericType Then
            Return ExtensionesDeObject_Sql.SydadexSerialize(valor).TranspileExpression(SqlDialect.SQLServer)
        Else
            Return CreateExpression(valor).TranspileExpression(dialect)
        End If
    End Function

    Public Shared Function IsEqual(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        If v1 Is Nothing And v2 Is Nothing Then Return True
        If v1 Is Nothing Or v2 Is Nothing Then Return False
        ' A reference-type value never equals a value-type one. Reference types other than String
        ' match only when both sides are the same instance, and Strings and value types fall
        ' through to Equals.
        If v1.GetType.IsClass <> v2.GetType.IsClass Then Return False
        If v1.GetType.IsClass AndAlso TypeOf v1 IsNot String Then Return v1 Is v2
        Return v1.Equals(v2)
    End Function

End Class
