' Builds CREATE FUNCTION statements as a sequence of separate SQL strings. CreateFunctionStm wraps
' a FunctionDefinition: for IsSql output it may first emit USE for the database, and it turns OR
' REPLACE into a drop-if-exists followed by a plain CREATE, while the other dialect writes CREATE
' OR REPLACE directly. FunctionDefinition renders the header and body, either a table-valued query
' wrapped in RETURN ( ... ) or a body wrapped in BEGIN/END. It works out database, schema and name
' by splitting FullName on dots. CreateFunctionStm also reports the routine's catalog, schema,
' name and type as information items.
Imports System.Text
Imports Sydadex.Code

Friend Class CreateFunctionStm
    Inherits SqlStm
    Implements InformationNode

    Sub New(functionDefinition As FunctionDefinition, orReplace As Boolean)
        MyBase.New(InstructionType.CreateFunction, functionDefinition.FunctionName)
        Me.FunctionDef = functionDefinition
        Me.OrReplace = orReplace
    End Sub
    Private ReadOnly OrReplace As Boolean
    Private ReadOnly FunctionDef As FunctionDefinition
    Public Function DatabaseName() As String
        Return FunctionDef.FunctionName.DatabaseName
    End Function
    Public Overrides Function StatementSubtype() As String
        If OrReplace Then Return "CREATE OR REPLACE FUNCTION"
        Return MyBase.StatementSubtype()
    End Function

    Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
        Dim sb As New StringBuilder

        ' USE is needed because for IsSql the definition is written with NombreConEsquema, which
        ' drops the database part, so the database context has to come from the preceding
        ' statement.
        If config.IsSql And FunctionDef.TieneDatabase Then Yield "USE " & FunctionDef.DatabaseName ''solo viene en esta sintaxis cuando tiene database, sino va el create directamente
        If Me.OrReplace Then
            If config.IsSql Then
                ' The drop and the create are yielded as separate statements, so a caller can run
                ' them one at a time.
                Yield DropProcedureStm.CodeDropRoutineIfExists(Me.FunctionDef.FunctionName, config)
                Yield "CREATE FUNCTION " & Me.FunctionDef.Code(config)
            Else
                Yield "CREATE OR REPLACE FUNCTION " & Me.FunctionDef.Code(config)
            End If
        Else
            Yield "CREATE FUNCTION " & Me.FunctionDef.Code(config)
        End If
    End Function

    ''' <summary>
    ''' These values come from FunctionName directly, not from the dot-splitting helpers of
    ''' FunctionDefinition.
    ''' </summary>
    Public Iterator Function Information() As IEnumerable(Of InformationItem) Implements InformationNode.Information
        Dim fn = Me.FunctionDef.FunctionName
        Yield New InformationItem("ROUTINE_CATALOG", fn.DatabaseName)
        Yield New InformationItem("ROUTINE_SCHEMA", fn.Schema)
        Yield New InformationItem("ROUTINE_NAME", fn.Name)
        Yield New InformationItem("ROUTINE_TYPE", "FUNCTION")
    End Function
End Class

Friend Class FunctionDefinition
    Inherits ScriptNode

    Friend ReadOnly FunctionName As FunctionName

    Private ReadOnly FunctionBody As ScriptNode
    Private ReadOnly Parameters As ParameterIdentifierList
    Private ReadOnly ReturnType As DataType
    Private ReadOnly Query As UnionStatement

    ''Para funciones que devuelven una tabla
    Sub New(nombre As FunctionName, parameters As ParameterIdentifierList, query As UnionStatement)
        ' Table-valued form: ReturnType and FunctionBody stay Nothing, and Code picks its branch
        ' by testing Query for Nothing.
        Me.FunctionName = nombre
        Me.Query = query
        Me.Parameters = parameters
    End Sub

    Sub New(nombre As FunctionName, parameters As ParameterIdentifierList, returnType As DataType, block As ScriptNode)
        ' Scalar form: Query stays Nothing, so Code uses ReturnType and FunctionBody.
        Me.FunctionName = nombre
        Me.FunctionBody = block
        Me.ReturnType = returnType
        Me.Parameters = parameters
    End Sub


    Friend Overrides Function Code(config As Config) As SqlString

        Dim sb As New StringBuilder
        Dim nombre = If(config.IsSql, NombreConEsquema(), NombreCompleto)
        Dim tipoRetorno = If(Query Is Nothing, ReturnType.Code(config).SQL, "TABLE")
        sb.AppendLine($"{nombre}({Parameters.Code(config)}) RETURNS {tipoRetorno} AS")

        If Not config.IsSql Then
            If Query IsNot Nothing Then
                sb.AppendLine(Query.Code(config).Tabulado)
            Else
                sb.AppendLine(FunctionBody.Code(config))
            End If
        Else
            If Query IsNot Nothing Then
                sb.AppendLine("RETURN (")
                ' Leading ';' characters are removed from the query text so that nothing sits
                ' between RETURN ( and the query.
                sb.AppendLine(Query.Code(config).SQL.TrimStart(";").Tabulado)
                sb.AppendLine(")")
            Else
                If TypeOf FunctionBody Is BlockStatement Then
                    ' A BlockStatement is written without an extra BEGIN/END wrapper because it
                    ' already supplies its own block.
                    sb.AppendLine(FunctionBody.Code(config).SQL.TrimStart(";")) 'se esta duplicando el begin
                Else
                    sb.AppendLine("BEGIN")
                    sb.AppendLine(FunctionBody.Code(config).Tabulado)
                    sb.AppendLine("END")
                End If
            End If
        End If

        Return sb.ToString
    End Function

    Public Function Nombre() As String
        Return NombreCompleto.Split(".").Last
    End Function

    Public Function NombreCompleto() As String
        Return Me.FunctionName.FullName
    End Function
    Public Function TieneDatabase() As Boolean
        ' More than two parts means a database is present; "Db.dbo.fn" has three parts, so this is
        ' True and DatabaseName returns "Db", the third part counted from the end.
        Return NombreCompleto.Split(".").Count > 2
    End Function
    Public Function DatabaseName() As String
        If TieneDatabase() Then
            Return NombreCompleto.Split(".").Reverse.ElementAt(2)
        Else
            Return String.Empty
        End If
    End Function
    Public Function NombreConEsquema() As String
        If TieneDatabase() Then
            ' For "Db.dbo.fn" this gives "dbo.fn".
            Return $"{Esquema()}.{Nombre()}"
        Else
            Return NombreCompleto()
        End If
    End Function
    Public Function Esquema() As String
        ' A bare name such as "fn" has no schema; for "dbo.fn" the second part from the end,
        ' "dbo", is returned.
        If NombreCompleto.Split(".").Count = 1 Then Return String.Empty
        Return NombreCompleto.Split(".").Reverse.ElementAt(1)
    End Function
End Class
