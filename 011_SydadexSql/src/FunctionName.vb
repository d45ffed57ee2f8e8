''' <summary>
''' Identifier for a called function that renders the call as SQL and validates argument counts.
''' FunctionCode joins the name's Code, the FunctionArguments code in parentheses and any OVER
''' clause. Argument counts come from the enclosing FunctionValue, so checks made inside SqlCode
''' look at the parsed call. CreateCustomFunctionName maps a name to the subclass whose description
''' matches it.
''' </summary>
Friend Class FunctionName
    Inherits Identifier

    Public Sub New(ByVal nombreCompleto As String)
        MyBase.New(IdentifierType.Function, nombreCompleto)
    End Sub

    Public Function [Is](ByVal name As String) As Boolean
        Return Me.Name.EsIgualA(name)
    End Function

    Public Overridable Function FunctionCode(functionValue As FunctionValue, config As Config) As SqlString
        ' The OVER clause written after the call (it was dropped: ROW_NUMBER() OVER (...) came out as ROW_NUMBER()).
        Dim over = functionValue.OverClause
        Return $"{Me.Code(config)}({functionValue.FunctionArguments.Code(config)})" & If(over Is Nothing, "", " " & over.Code(config).SQL)
    End Function

    Friend Overrides Function Code(config As Config) As SqlString

        Dim sd = config.ActualDialect

        Dim partes = Me.FullName.DividePorPuntosConsiderandoCorchetes
        ' A single undotted part without spaces, such as SUM, is returned unchanged; dotted names
        ' or names with spaces go through EncorchetaConsiderandoPuntos with the current dialect.
        If partes.Count = 1 AndAlso Not partes.Single.Contains(" ") Then Return partes.Single

        Return FullName.EncorchetaConsiderandoPuntos(sd)

    End Function

    Public ReadOnly Property IsAggregate As Boolean
        Get
            Return TypeOf (Me) Is AggregationFunctionName
        End Get
    End Property


    Public Shared Function CreateCustomFunctionName(name As String) As FunctionName
        ' SingleOrDefault throws if two subclasses share a description; brackets are stripped for
        ' matching, but the constructor receives the name as written.
        Dim tipo = CurrentDomain.Subclasses(Of FunctionName).Where(Function(type) type.GetDescription.EsIgualA(name.SinCorchetes)).SingleOrDefault
        If tipo IsNot Nothing Then Return CType(tipo.InvokeConstructor(name), FunctionName)
        Return Nothing
    End Function

    Public Sub VerifyArgumentCount(num As Integer)
        If Me.ArgumentCount <> num Then
            If num = 0 Then
                Throw New CronoException($"La función {UpperName} no requiere ningún argumento.")
            ElseIf num = 1 Then
                Throw New CronoException($"La función {UpperName} requiere {num} argumento.")
            Else
                Throw New CronoException($"La función {UpperName} requiere {num} argumentos.")
            End If
        End If

    End Sub

    Public Sub VerifyAtLeastArgumentCount(num As Integer)
        If Me.ArgumentCount < num Then Throw New CronoException($"La función {UpperName} no requiere al menos {num} argumentos.")
    End Sub

    Public ReadOnly Property ArgumentCount As String
        Get
            ' Zero when there is no enclosing FunctionValue or it has no arguments.
            Return (Me.AscendienteTipo(Of FunctionValue)?.Arguments?.Count).IfIsNull(0)
        End Get
    End Property

    Public ReadOnly Property UpperName As String
        Get
            Return Name.ToUpper
        End Get
    End Property

End Class
