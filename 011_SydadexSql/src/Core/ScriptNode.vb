Imports System.Reflection

''' <summary>
''' Base of every node of the syntax tree the parser builds. Padre, Location and LastLocation
''' are set by the parser's Reduce; the child nodes are the nodes a node holds in its fields.
''' Its namespace is the assembly's default one, under which the embedded resources are named.
''' </summary>
<DefaultNamespace>
Public MustInherit Class ScriptNode

    Public Property Padre As ScriptNode
    Public Property Location As Location
    Public Property LastLocation As Location

#Region "Code"

    ''' <summary>
    ''' The node as code. A node that writes itself as several statements overrides Codes and
    ''' these are joined by blank lines; any other node writes its child nodes one after another.
    ''' </summary>
    Friend Overridable Function Code(config As Config) As SqlString
        If OverridesCodes() Then Return String.Join(vbNewLine & vbNewLine, Codes(config).Select(Function(c) c?.SQL))
        Return CodeNodes(config, " ")
    End Function

    ''' <summary>
    ''' The node as a list of statements; one by default.
    ''' </summary>
    Friend Overridable Function Codes(config As Config) As IEnumerable(Of SqlString)
        Return {Code(config)}
    End Function

    Private Function OverridesCodes() As Boolean
        Return Me.GetType.GetMethod(NameOf(Codes), BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {GetType(Config)}, Nothing).DeclaringType IsNot GetType(ScriptNode)
    End Function

    Friend Function CodeNodes(config As Config, separator As String) As String
        Return String.Join(separator, Nodes.Select(Function(n) n.Code(config)?.SQL).Where(Function(s) Not String.IsNullOrEmpty(s)))
    End Function

    ''' <summary>
    ''' The node written back as RenreVo.
    ''' </summary>
    Public Function CodeRenreVo() As String
        Return Code(New Config With {.OutputType = CodeType.RenreVo, .Context = TranspileContext})
    End Function

    ''' <summary>
    ''' The SQL statements of the node for a context.
    ''' </summary>
    Friend Function SQLs(sharedContext As ISharedContext) As IEnumerable(Of SqlString)
        Return Codes(New Config With {.OutputType = CodeType.SQL, .Context = sharedContext})
    End Function

    Public ReadOnly Property Md5Hash As String
        Get
            Return CodeRenreVo().MD5
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return CodeRenreVo()
    End Function

#End Region

#Region "Context"

    Private _TranspileContext As ISharedContext
    ''' <summary>
    ''' The context the node is transpiled in: its own, or the one of its nearest ancestor.
    ''' </summary>
    Public Property TranspileContext As ISharedContext
        Get
            If _TranspileContext Is Nothing AndAlso Padre IsNot Nothing Then Return Padre.TranspileContext
            Return _TranspileContext
        End Get
        Set(value As ISharedContext)
            _TranspileContext = value
        End Set
    End Property

    Private _Context As Context
    ''' <summary>
    ''' The parse the node comes from: its own, or the one of its nearest ancestor.
    ''' </summary>
    Friend Property Context As Context
        Get
            If _Context Is Nothing AndAlso Padre IsNot Nothing Then Return Padre.Context
            Return _Context
        End Get
        Set(value As Context)
            _Context = value
        End Set
    End Property

    ''' <summary>
    ''' The column the node is part of (a column is its own).
    ''' </summary>
    Friend ReadOnly Property ColumnSource As Column
        Get
            If TypeOf Me Is Column Then Return DirectCast(Me, Column)
            Return AscendienteTipo(Of Column)()
        End Get
    End Property

    ''' <summary>
    ''' The catalog the tables of the node come from.
    ''' </summary>
    Friend ReadOnly Property CatalogoTabla As ICatalog
        Get
            Return Catalog
        End Get
    End Property

    Private _Catalog As ICatalog
    ''' <summary>
    ''' The catalog set on the node, or the one of its nearest ancestor.
    ''' </summary>
    Public Overridable Property Catalog As ICatalog
        Get
            If _Catalog Is Nothing AndAlso Padre IsNot Nothing Then Return Padre.Catalog
            Return _Catalog
        End Get
        Set(value As ICatalog)
            _Catalog = value
        End Set
    End Property

    ''' <summary>
    ''' Called once the node has its parent and context, for nodes that prepare derived data.
    ''' </summary>
    Protected Friend Overridable Sub Inicializar()
    End Sub

#End Region

#Region "Tree"

    Private Shared ReadOnly NodeFields As New Concurrent.ConcurrentDictionary(Of Type, FieldInfo())

    Private Shared Function FieldsOf(t As Type) As FieldInfo()
        Return NodeFields.GetOrAdd(t, Function(tt)
                                          Dim chain As New List(Of Type)
                                          Dim c = tt
                                          While c IsNot Nothing AndAlso c IsNot GetType(ScriptNode)
                                              chain.Insert(0, c)
                                              c = c.BaseType
                                          End While
                                          Return chain.SelectMany(Function(x) x.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)).
                                                       Where(Function(f) Not f.FieldType.IsPrimitive AndAlso f.FieldType IsNot GetType(String) AndAlso Not f.FieldType.IsEnum).ToArray
                                      End Function)
    End Function

    ''' <summary>
    ''' The child nodes: the nodes held in the node's fields (alone or in lists) that hang under
    ''' it or under no node yet, in declaration order. Nodes that hang elsewhere are references.
    ''' </summary>
    Public Function Nodes() As List(Of ScriptNode)
        Dim result As New List(Of ScriptNode)
        For Each f In FieldsOf(Me.GetType)
            Dim v = f.GetValue(Me)
            If TypeOf v Is ScriptNode Then
                AddChild(result, CType(v, ScriptNode))
            ElseIf TypeOf v Is IEnumerable AndAlso Not TypeOf v Is String AndAlso Not TypeOf v Is ScriptNode Then
                For Each item In CType(v, IEnumerable)
                    If TypeOf item Is ScriptNode Then AddChild(result, CType(item, ScriptNode))
                Next
            End If
        Next
        Return result
    End Function

    Private Sub AddChild(result As List(Of ScriptNode), n As ScriptNode)
        If n Is Me OrElse result.Contains(n) Then Exit Sub
        ' A node built by a constructor (not by a rule) has no parent yet: it hangs under its holder. The
        ' node a jump comes from (PadreSalto) and the holder's own ancestors are references, not children.
        If n.Padre Is Nothing AndAlso n IsNot PadreSalto AndAlso Not EsAscendiente(n) Then n.Padre = Me
        If n.Padre Is Me Then result.Add(n)
    End Sub

    Private Function EsAscendiente(n As ScriptNode) As Boolean
        Dim p = Me.Padre
        While p IsNot Nothing
            If p Is n Then Return True
            p = p.Padre
        End While
        Return False
    End Function

    ''' <summary>
    ''' The node a node built from another text (a catalog object's definition) expands; the
    ''' parent across that jump.
    ''' </summary>
    Friend Property PadreSalto As ScriptNode

    ''' <summary>
    ''' How many such jumps lie between the node and the root.
    ''' </summary>
    Friend ReadOnly Property NumSaltos As Integer
        Get
            Dim n = 0
            Dim p As ScriptNode = Me
            While p IsNot Nothing
                If p.PadreSalto IsNot Nothing Then
                    n += 1
                    p = p.PadreSalto
                Else
                    p = p.Padre
                End If
            End While
            Return n
        End Get
    End Property

    ''' <summary>
    ''' A single value: a unary expression, a leaf, or a node whose only child is one (a parenthesized
    ''' value whose expression is one); an operation or an AND/OR list of several items is not.
    ''' </summary>
    Public ReadOnly Property IsUnary As Boolean
        Get
            If TypeOf Me Is ExpressionUnary Then Return True
            If TypeOf Me Is ExpressionValue AndAlso DirectCast(Me, ExpressionValue).Expression IsNot Nothing Then Return DirectCast(Me, ExpressionValue).Expression.IsUnary
            Dim children = Nodes
            Return children.Count = 0 OrElse (children.Count = 1 AndAlso children(0).IsUnary)
        End Get
    End Property

    ''' <summary>
    ''' The nearest ancestor of type T, or Nothing.
    ''' </summary>
    Public Function AscendienteTipo(Of T As Class)() As T
        Dim p = Me.Padre
        While p IsNot Nothing
            If TypeOf p Is T Then Return TryCast(p, T)
            p = p.Padre
        End While
        Return Nothing
    End Function

    Public Function TengoAscendienteTipo(Of T As Class)() As Boolean
        Return AscendienteTipo(Of T)() IsNot Nothing
    End Function

    ''' <summary>
    ''' Every descendant of type T, depth first in tree order.
    ''' </summary>
    Public Function DescendientesTipo(Of T)() As IEnumerable(Of T)
        Dim result As New List(Of T)
        Dim visited As New HashSet(Of ScriptNode)
        Dim pending As New Stack(Of ScriptNode)
        For Each n In Enumerable.Reverse(Nodes)
            pending.Push(n)
        Next
        While pending.Count > 0
            Dim n = pending.Pop
            If Not visited.Add(n) Then Continue While
            If TypeOf n Is T Then result.Add(CType(CObj(n), T))
            For Each c In Enumerable.Reverse(n.Nodes)
                pending.Push(c)
            Next
        End While
        Return result
    End Function

    Public Function TieneDescendientes(Of T)() As Boolean
        Return DescendientesTipo(Of T).Any
    End Function

    ''' <summary>
    ''' Whether the node is this one or hangs under it.
    ''' </summary>
    Public Function Contains(node As ScriptNode) As Boolean
        Dim p = node
        While p IsNot Nothing
            If p Is Me Then Return True
            p = p.Padre
        End While
        Return False
    End Function

    ''' <summary>
    ''' The identifiers used as values under the node (column and variable references).
    ''' </summary>
    Friend Function Identificadores() As IEnumerable(Of IdentifierValue)
        Return DescendientesTipo(Of IdentifierValue)()
    End Function

    ''' <summary>
    ''' The select the node belongs to: a select itself, else its nearest select ancestor (SelectStm.WithPrefix
    ''' reads its own position in the union through it; the select above a select is SuperSelect).
    ''' </summary>
    Public ReadOnly Property SelectStm As SelectStm
        Get
            If TypeOf Me Is SelectStm Then Return CType(CObj(Me), SelectStm)
            Return AscendienteTipo(Of SelectStm)()
        End Get
    End Property

    ''' <summary>
    ''' The statements directly under the node (not the ones nested in them).
    ''' </summary>
    Friend Function SubStatements() As IEnumerable(Of IStatement)
        Dim result As New List(Of IStatement)
        For Each n In Nodes
            If TypeOf n Is IStatement Then
                result.Add(CType(n, IStatement))
            Else
                result.AddRange(n.SubStatements)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' The instructions directly under the node (not the ones nested in them).
    ''' </summary>
    Friend Function SubInstrucciones() As IEnumerable(Of IInstruccion)
        Dim result As New List(Of IInstruccion)
        For Each n In Nodes
            If TypeOf n Is IInstruccion Then
                result.Add(CType(n, IInstruccion))
            Else
                result.AddRange(n.SubInstrucciones)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' The identifiers the node uses, its nested statements aside.
    ''' </summary>
    Friend Function IIdentifiers() As IEnumerable(Of IIdentifier)
        Dim result As New List(Of IIdentifier)
        For Each n In Nodes
            If TypeOf n Is IIdentifier Then result.Add(CType(n, IIdentifier))
            If Not TypeOf n Is IInstruccion Then result.AddRange(n.IIdentifiers)
        Next
        Return result
    End Function

#End Region

#Region "Materialización"

    ''' <summary>
    ''' The queries under the node that are materialized into a table (INTO ...), innermost first.
    ''' </summary>
    Friend Function ConsultasMaterializablesInteriores() As IEnumerable(Of IConsultaMaterializada)
        Return Enumerable.Reverse(DescendientesTipo(Of ScriptNode).OfType(Of IConsultaMaterializada).Where(Function(c) c.Materialize).ToList).ToList
    End Function

    ''' <summary>
    ''' The CHECK SNOWFLAKE queries of the selects under the node.
    ''' </summary>
    Friend Function SentenciasCheckSnowflakesInteriores(config As Config) As IEnumerable(Of SqlString)
        Return DescendientesTipo(Of SelectStm).
            Where(Function(s) s.FromClause?.CheckSnowflake IsNot Nothing).
            Select(Function(s) New SqlString(s.FromClause.SentenciaCheckSnowflake(config))).ToList
    End Function

#End Region

#Region "Values"

    Public Overridable ReadOnly Property SqlVariables As IEnumerable(Of String)
        Get
            Return Nodes.SelectMany(Function(n) n.SqlVariables).Distinct(StringComparer.OrdinalIgnoreCase).ToList
        End Get
    End Property

#End Region

End Class
