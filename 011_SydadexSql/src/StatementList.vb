''' <summary>
''' Holds an ordered sequence of SQL statements and renders them as one script. Each statement's
''' text pieces are joined with a blank line between them. Evaluation looks only at the first
''' statement and runs it as a query when it is one.
''' </summary>
Friend Class StatementList
    Inherits br
    Friend ReadOnly Items As New List(Of SqlStm)

    Sub New()
    End Sub

    Sub New(primero As SqlStm)
        Me.Items.Add(primero)
    End Sub

    Sub NuevoStm(stm As SqlStm)
        If stm Is Nothing Then
        Else
            Me.Items.Add(stm)
        End If
    End Sub

    Public Overloads Function Instrucciones() As IEnumerable(Of IInstruccion)
        Return Me.SubInstrucciones
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Return String.Join(vbNewLine & vbNewLine, Me.Codes(config))
    End Function

    Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
        ' A statement may expand into several pieces; a union inside this list, for example,
        ' yields its materialization statements before its query. Null items are skipped.
        Return Me.Items.SkipNulls.SelectMany(Function(i) i.Codes(config))
    End Function

    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return {}
    End Function

    Public Overrides Function Value() As Object
        Return Me
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        ' With an empty list FirstOrDefault yields Nothing, which fails the TypeOf test, so
        ' Undefined.Value is returned.
        Dim sentencia = Me.Items.FirstOrDefault

        If TypeOf sentencia Is ISydadexConsulta Then
            Dim qq = sentencia.Cast(Of ISydadexConsulta)
            Return config.EvaluateQuery(qq)
        Else
            Return Undefined.Value
        End If
    End Function
End Class
