Option Strict Off
Imports Sydadex.Sql

Public Module ExtensionesDeStatement

    <Runtime.CompilerServices.Extension>
    Public Function MainTables(proc As ICreateProcedure) As IEnumerable(Of String)
        ' One name per load, in load order, with duplicates kept; unlike ReferencedTables, it
        ' is neither deduplicated nor sorted.
        Return proc.Loads.Select(Function(etl) etl.MainIdentifier.FullName)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ReferencedTables(proc As ICreateProcedure) As IEnumerable(Of String)
        Return proc.Loads.SelectMany(Function(etl) etl.ReferencedTables).Distinct.Ordered
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ReferencedTables(load As IEtlStatement) As IEnumerable(Of String)
        ' A Nothing load gives an empty sequence instead of failing.
        If load Is Nothing Then Return {}
        Dim target = load.TargetTable?.FullName
        ' The target's name is passed to ExceptOne. It is Nothing when the load has no
        ' TargetTable.
        Dim rts = EmptyIfNull(load?.Identifiers).
            Select(Function(i) i.FullName).ExceptOne(target).Distinct
#Disable Warning IL2026 ' Ordered usa Reflection, no obstante esta proyección no es un tipo complejo por lo que todas sus propiedades sobreviven el trimming.
        ' Ordered relies on reflection; the IL2026 warning stays off only around this one
        ' call.
        Return rts.Ordered
#Enable Warning IL2026
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IdentitySchemaColumn(etl As IEtlStatement) As IColumn
        ' Without an identity column this returns Nothing, so ModelColumns adds no extra
        ' column.
        If etl.IdentityColumn Is Nothing Then Return Nothing
        Return New SchemaColumn(etl.IdentityColumn, etl.IsIdentityColumnClustered)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToDisplay(stm As IStatement) As HtmlDisplay
        ' Queries are shown as a table. Generic objects are shown only when their value is
        ' already an HtmlDisplay, and anything else gives Nothing.
        If TypeOf stm Is IQueryStatement Then
            Dim q = CType(stm, IQueryStatement)
            Return New TableDisplay With {.DataSource = q}
        ElseIf TypeOf stm Is IGenericObject Then
            Dim value = stm.Cast(Of IGenericObject).Value
            If TypeOf value Is HtmlDisplay Then Return CType(value, HtmlDisplay)
        End If
        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Model(stm As IStatement) As IIdentifier
        ' Tables and views name themselves. Procedures use their Model, and ETL statements use
        ' their main identifier.
        If stm.Type = InstructionType.CreateTable OrElse stm.Type = InstructionType.CreateView Then
            Return stm.MainIdentifier
        ElseIf TypeOf stm Is ICreateProcedure Then
            Return stm.Cast(Of ICreateProcedure).Model
        ElseIf TypeOf stm Is IEtlStatement Then
            Return stm.Cast(Of IEtlStatement).MainIdentifier
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Indica la descripción del <see cref="EngineAction"/> asociado al statement, o (en caso de no estarlo) del tipo de statement.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function StatementTypeDescription(stm As IStatement) As String
        Dim act = stm.StatementAction
        ' An empty description from the action counts as none and falls through to the ETL
        ' type, then to the instruction type.
        If act IsNot Nothing Then
            Dim actionDesc = act.ActionTypeDescription
            If actionDesc <> "" Then Return actionDesc
        End If
        If TypeOf stm Is IEtlStatement Then
            Dim value = CType(stm, IEtlStatement).EtlType.EtlTypeDescription
            If value IsNot Nothing Then Return value
        End If
        Return stm.Type.DescriptionAttribute()
    End Function

    ''' <summary>
    ''' Dada una instrucción LOAD o CREATE DIVISION/FACT devuelve el tipo de tabla <see cref="EtlType"/> a la que se refiere. Dado un CREATE PROCEDURE, devuelve el tipo
    ''' de instrucción LOAD que hace el proceso, si solo hay una, o Nothing, si no hay ninguna o más de una. Para las otras instrucciones devuelve su tipo.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function LoadType(stm As IStatement) As String
        If stm.Type = InstructionType.CreateTable Then Return "TABLE"
        If stm.Type = InstructionType.CreateView Then Return "VIEW"
        If TypeOf stm Is IEtlStatement Then Return stm.StatementTypeDescription
        ' A procedure with no model load gives Nothing through the ?. operator.
        If TypeOf stm Is ICreateProcedure Then
            Dim load = CType(stm, ICreateProcedure).ModelLoad
            Return If(load Is Nothing, Nothing, StatementTypeDescription(CType(load, IStatement)))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Dado un procedimiento de creación de tablas detecta la instrucción LOAD que se encarga de cargar la tabla principal (MODEL o FROM) y devuelve
    ''' su <see cref="IEtlStatement"/>. En caso de no encontrarse devuelve Nothing. Si se encuentra más de una solo se devuelve la última.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ModelLoad(proc As ICreateProcedure) As IEtlStatement
        Dim target = proc.Model?.FullName
        ' LastOrDefault means that when several loads write the model table, the later one
        ' wins. A procedure without a model returns Nothing without scanning its loads.
        Return If(target Is Nothing, Nothing, proc.Loads.LastOrDefault(Function(etl) target.EsIgualA(etl.TargetTable?.FullName)))
    End Function

    ''' <summary>
    ''' Devuelve los nombres de las tablas de origen utilizadas por la instrucción. Si es un CREATE PROCEDURE se basa en el último LOAD que produce
    ''' la tabla objetivo del CREATE PROCEDURE. Si es una instrucción LOAD, CREATE DIMENSION o CREATE FACT usa su consulta. CREATE VIEW
    ''' (<see cref="InstructionType.CreateView"/>) analiza la propia instrucción. En cualquier otro caso devuelve {}.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function SourceTables(stm As IStatement) As IEnumerable(Of String)
        Dim q As IStatement = Nothing
        If stm.Type = InstructionType.CreateView Then
            q = stm
        ElseIf TypeOf stm Is IEtlStatement Then
            q = CType(stm, IEtlStatement).QueryStatement
        ElseIf TypeOf stm Is ICreateProcedure Then
            q = CType(stm, ICreateProcedure).ModelLoad()?.QueryStatement
        End If
        If q Is Nothing Then Return {}
        ' Tables reached only through a column's foreign key are excluded. The match is by
        ' reference, so the same name used elsewhere as a separate identifier is still listed.
        Dim columnReferences = If(TypeOf q Is IQueryStatement, CType(q, IQueryStatement).Columns.EmptyIfNull.OfType(Of IColumn).Select(Function(c) c.ForeignKey?.ReferencedTable).Where(Function(id) id IsNot Nothing).ToList(), New List(Of IIdentifier))
        ' Case-insensitive both when removing duplicates and when sorting, so "Sales" and
        ' "SALES" give a single entry.
        Return q.Identifiers.Where(Function(id) id.Type = IdentifierType.OtherTable AndAlso columnReferences.Any(Function(r) ReferenceEquals(r, id)) = False).
            Select(Function(id) id.FullName).Distinct(StringComparer.OrdinalIgnoreCase).OrderBy(Function(name) name, StringComparer.OrdinalIgnoreCase).ToList
    End Function

    ''' <summary>
    ''' Produce la estructura de columnas de la tabla que se crea en la instrucción (suponiendo que solo hay una y es la principal). No funciona con tablas temporales
    ''' (estén o no indicadas con physical). En el caso de los procesos de creación de tablas y proyecciones usa la última instrucción LOAD que carga la tabla
    ''' principal (MODEL). En el resto de casos usa (en su caso) la primera consulta que exista dentro de la instruicción proporcionada.
    ''' Si la instrucción es una vista usa la consulta que la define (todo el statement, en absoluto lo que tenga dentro).
    ''' En el caso de las consultas el resultado debe ser el mismo que en <see cref="IQueryStatement.AllColumns(ISydadexDb)"/>
    ''' Si la consulta es SELECT * y solo hay una tabla de origen lo comprueba para expandir el asterisco.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ModelColumns(stm As IStatement) As IEnumerable(Of IColumn)
        If TypeOf stm Is ICreateTable Then Return CType(stm, ICreateTable).Columns.ToList
        Dim etl As IEtlStatement = Nothing
        If TypeOf stm Is IEtlStatement Then
            etl = CType(stm, IEtlStatement)
        ElseIf TypeOf stm Is ICreateProcedure Then
            etl = CType(stm, ICreateProcedure).ModelLoad()
        End If
        ' Without a query, including a procedure with no model load, the result is an empty
        ' list.
        If etl?.QueryStatement Is Nothing Then Return {}
        Dim cols As New List(Of IColumn)
        ' The identity column, when there is one, always comes before the query's columns.
        cols.AddIfNotNull(etl.IdentitySchemaColumn)
        ' Asterisk columns are dropped rather than expanded, and items that are not IColumn
        ' are filtered out.
        cols.AddRange(etl.QueryStatement.Columns.EmptyIfNull.Where(Function(c) c.IsAsterix = False).OfType(Of IColumn))
        Return cols
    End Function

    ''' <remarks>Si el Statement tiene un <see cref="IGenericObject"/> como Value y dicho Value es un <see cref="EngineAction"/> lo devuelve. En cualquier otro caso Nothing.</remarks>
    <Runtime.CompilerServices.Extension>
    Public Function StatementAction(stm As IStatement) As EngineAction
        ' Returns Nothing when the statement is not an IGenericObject or its Value is not an
        ' EngineAction.
        Return TryCast(TryCast(stm, IGenericObject)?.Value, EngineAction)
    End Function

    ''' <summary>
    ''' Elimina tantos contenedores <see cref="AuditableAction"/> como sean necesarios hasta llegar al fondo
    ''' Por ejemplo, para transformar la SESSION al objeto final.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function InnerAction(action As EngineAction) As EngineAction
        ' Recurses through nested wrappers, so AUDITABLE(AUDITABLE(X)) gives X. A wrapper
        ' whose Action is Nothing gives Nothing.
        If TypeOf action Is AuditableAction Then Return CType(action, AuditableAction).Action?.InnerAction Else Return action
    End Function

    ''' <summary>
    ''' Devuelve el nombre con el que se define la acción en el SDL, considerando que puede ir envuelta en AUDITABLE (devuelve el nombre
    ''' de la acción, no el de AUDITABLE). Si no hay acción devuelve "".
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ActionTypeDescription(action As EngineAction) As String
        Dim inner = action.InnerAction
        ' The name comes from the unwrapped type, so the wrapper's own name never appears.
        Return If(inner Is Nothing, "", inner.GetType().SdlName)
    End Function

    ''' <summary>
    ''' Indica si una acción o si la acción contenida dentro de un wrapper está marcada como obsoleta
    ''' con el atributo <see cref="ObsoleteAttribute"/>.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsObsolete(action As EngineAction) As Boolean
        Dim inner = action.InnerAction
        ' Only the innermost action is checked; an obsolete wrapper does not count.
        Return inner IsNot Nothing AndAlso inner.GetType.HasAttribute(Of ObsoleteAttribute)
    End Function

    ''' <summary>
    ''' Si la pila de expresiones del motor tiene más de una clave aplica sus valores a la instrucción y devuelve la instrucción resultante.
    ''' En otro caso devuelve la instrucción sin cambios.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ApplyValues(stm As IStatement, engine As EngineContext) As IStatement
        ' A single key leaves the statement unchanged. A missing engine or stack counts as
        ' zero keys.
        If EmptyIfNull(engine?.ExpressionStack?.Keys).Count > 1 Then
            Return engine.ExpressionStack.Dictionary.ApplyValues(stm.Cast(Of ScriptNode)).ToStatement
        Else
            Return stm
        End If
    End Function

    <Runtime.CompilerServices.Extension>
    Public Iterator Function InstructionHierarchyFromLine(parentInstruction As IStatement, lineNumber As Integer) As IEnumerable(Of IStatement)
        If parentInstruction IsNot Nothing Then
            ' The parent comes out before its descendants, so the sequence runs from outermost
            ' to innermost.
            Yield parentInstruction
            parentInstruction.SubInstrucciones.ToList
            ' Descends only into the one child that encloses the line, so the result is a
            ' single chain, not a tree.
            For Each child In InstructionHierarchyFromLine(parentInstruction.SubInstrucciones.ToList, lineNumber)
                Yield child
            Next
        End If
    End Function

    <Runtime.CompilerServices.Extension>
    Public Iterator Function InstructionHierarchyFromLine(instructions As IEnumerable(Of IStatement), lineNumber As Integer) As IEnumerable(Of IStatement)
        Dim instruction = If(instructions.IsNullOrEmpty, Nothing, instructions.TakeWhile(Function(ins) ins.StatmentTextPosition.LineNumber <= lineNumber).LastOrDefault)
        ' If no instruction starts at or before the line, the walk stops here and nothing more
        ' is yielded.
        If instruction Is Nothing Then Exit Function
        For Each sttm In InstructionHierarchyFromLine(instruction, lineNumber)
            Yield sttm
        Next
    End Function

End Module
