' Builds a syntax tree for the RenreVo dialect on top of the GOLD parser engine, using grammar
' tables loaded once from an embedded resource. DoParse drives the engine one step at a time; on
' each reduction, Reduce asks CreateNewObject for the production's object, stores it in the
' reduction's Tag and links child nodes to it through Padre. The CreateRule_ overrides build those
' objects (Programa, StatementList, SelectStm, clauses, rows, top arguments) from the values at
' fixed positions of each production. Results come out bottom-up, and the root ends up in
' CurrentReduction.Tag after Accept. ReadProperty and GetSdlTypeName each run a full parse, then
' read the single object statement from that root.
Imports Sydadex.Sql.GoldParser
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Linq

Partial Friend Class RenreVoParser
    Inherits TemplateParser

#Region "Constantes"
    ''' <summary>
    ''' Manifest resource name of the compiled grammar tables; it must match the embedded resource
    ''' name exactly, or GetManifestResourceStream returns Nothing.
    ''' </summary>
    Friend Const GrammarFile As String = "Sydadex.Sql.RenreVoGrammar.egt"

#End Region

    ''' <summary>
    ''' Backing field for ReadingSingleProperty; both constructors set it to False and ReadProperty
    ''' sets it to True before parsing.
    ''' </summary>
    Private _ReadingSingleProperty As Boolean
    ''' <summary>
    ''' Shared, so the grammar tables are read from the executing assembly once for the type and
    ''' reused by every parser instance.
    ''' </summary>
    Private Shared Grammar As New GoldParser.Grammar(Assembly.GetExecutingAssembly.GetManifestResourceStream(GrammarFile))

#Region "Reglas"
    ''' <summary>
    ''' Pass-through start rule: the child's value becomes the root value unchanged, so the root Tag
    ''' is whatever the inner rule built.
    ''' </summary>
    Protected Overrides Function CreateRule_Inicio(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(0)
    End Function

    ''' <summary>
    ''' Takes the last ScriptNode of the production, which skips the leading tokens of the
    ''' deserialize form.
    ''' </summary>
    Protected Overrides Function CreateRule_Inicio_Sydadex_deserialize(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.LastItem(Of ScriptNode)()
    End Function

    ''' <summary>
    ''' Returns the value at position 1, the part that follows the leading marker.
    ''' </summary>
    Protected Overrides Function CreateRule_Inicio_Sydadex_deserialize_into(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(1)
    End Function

    ''' <summary>
    ''' Same as the deserialize-into form: the value at position 1 is passed up unchanged.
    ''' </summary>
    Protected Overrides Function CreateRule_Inicio_Sydadex_clean_code(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(1)
    End Function

    ''' <summary>
    ''' Wraps the statement list at position 0 in a Programa.
    ''' </summary>
    Protected Overrides Function CreateRule_Deserializable(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New Programa(DirectCast(Tokens.Item(0), StatementList))
    End Function

    ''' <summary>
    ''' This alternative carries one ScriptNode, which is passed up as is.
    ''' </summary>
    Protected Overrides Function CreateRule_Deserializable2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.SingleItem(Of ScriptNode)()
    End Function

    ''' <summary>
    ''' Normal program form: the statement list at position 0 becomes the Programa's content.
    ''' </summary>
    Protected Overrides Function CreateRule_Programa(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New Programa(DirectCast(Tokens.Item(0), StatementList))
    End Function

    ''' <summary>
    ''' When the input is one bare object, it is wrapped from the inside out: GenericObjectStm, then
    ''' a one-item StatementList, then Programa. The statement and the list are built here, not as
    ''' reduction tags, so Reduce never links them; their Padre values are set by hand. The
    ''' statement copies the object's Location so positions point at the source object.
    ''' </summary>
    Protected Overrides Function CreateRule_Programa2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Dim node As ScriptNode = Tokens.GetItem(Of ScriptNode)()
        Dim stm As New GenericObjectStm(node, config)
        Dim list As New StatementList(DirectCast(stm, SqlStm))
        stm.Padre = list
        DirectCast(stm, ScriptNode).Location = node.Location
        Dim prog As New Programa(list)
        list.Padre = prog
        Return prog
    End Function

    ''' <summary>
    ''' Left-recursive list: the first item is the list built so far and the last is the new
    ''' statement, appended to the same instance. For "a; b; c", Sqlstms2 creates [a], then two
    ''' Sqlstms reductions append b and c.
    ''' </summary>
    Protected Overrides Function CreateRule_Sqlstms(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Dim list As StatementList = Tokens.FirstItem(Of StatementList)()
        list.NuevoStm(DirectCast(Tokens.LastItem(), SqlStm))
        Return list
    End Function

    Protected Overrides Function CreateRule_Sqlstms2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Base case of the statement list: a new list holding the first statement.
        Return New StatementList(DirectCast(Tokens.Item(0), SqlStm))
    End Function
#End Region

#Region "Generador de objetos"
#Region "Nueva Instancia"
    ''' <summary>
    ''' Parses source text directly with the shared grammar.
    ''' </summary>
    Public Sub New(ByVal input As String)
        MyBase.New(input, Grammar)
        ReadingSingleProperty = False
    End Sub
    ''' <summary>
    ''' Parses a set of files; the replacements are handed to the base class with them.
    ''' </summary>
    Public Sub New(ByVal files As IEnumerable(Of FileInfo), ByVal replacements As IEnumerable(Of IReplacement))
        MyBase.New(files, Grammar, replacements)
        ReadingSingleProperty = False
    End Sub
#End Region

#Region "Analizar(Parse)"

    ''' <summary>
    ''' Realiza el análisis del Codigo, produciendo un objeto Programa
    ''' </summary>
    Public Function DoParse(ByVal config As Config) As ParseMessage
        ' Stays unassigned until the first Parse call; the loop runs at least once because done
        ' starts False.
        Dim response As ParseMessage
        Dim done As Boolean = False
        ' Each Parse call moves the engine one step. Objects are built bottom-up on Reduction
        ' messages, and Accept leaves the root in CurrentReduction. Messages not listed below just
        ' continue the loop.
        Do While Not done
            response = Parse()
            Select Case response
                Case ParseMessage.Reduction
                    ' Runs before the engine goes on, so parent productions find their children's
                    ' objects already in the Tags.
                    Reduce(config)
                Case ParseMessage.Accept

                    done = True
                Case ParseMessage.TokenRead

                    ' Remembers the last real token so a later syntax error can quote it.
                    If CurrentToken.Name <> "EOF" Then
                        LastToken = CurrentToken
                    Else
                        ' EOF arriving before any real token means blank input. The loop ends with
                        ' ParseMessage.Empty instead of waiting for Accept, and callers that need
                        ' Accept treat this as failure.
                        If LastToken Is Nothing Then
                            response = ParseMessage.Empty
                            done = True
                        End If
                    End If

                Case ParseMessage.LexicalError
                    Throw New ParserException("LEXICAL ERROR! Cannot recognize token")
                Case ParseMessage.InternalError
                    Throw New ParserException("INTERNAL ERROR!")
                Case ParseMessage.CommentError
                    Throw New ParserException("COMMENT ERROR! Unexpected end of file")
                Case ParseMessage.SyntaxError
                    ' Without a remembered token there is nothing to quote; otherwise the message
                    ' names the last token's text and carries the current Location.
                    If LastToken Is Nothing Then
                        Throw New ParserException("SYNTAX ERROR!")
                    Else
                        Throw New SyntaxErrorException(String.Format("Incorrect syntax near '{0}'", LastToken.Data.ToString), Location)
                    End If
            End Select
        Loop
        Return response
    End Function

    ''' <summary>
    ''' Builds the object for the current production and stores it in the reduction's Tag, where the
    ''' enclosing reduction will read it as a child value.
    ''' </summary>
    Private Sub Reduce(ByVal config As Config)
        Dim obj As Object = CreateNewObject(CurrentReduction, config)
        CurrentReduction.Tag = obj
        If TypeOf obj Is ScriptNode Then
            ' The Integer count converts to Boolean, so empty productions (count 0) skip this
            ' step. A Location already set by the rule, as in CreateRule_Programa2, is kept.
            If CurrentReduction.Tokens.Count() Then
                With DirectCast(CurrentReduction.Tag, ScriptNode)
                    If .Location Is Nothing Then
                        .Location = CurrentReduction.Location
                        .LastLocation = CurrentReduction.LastLocation
                    End If
                End With
            End If
            With DirectCast(obj, ScriptNode)
                ' Child linking runs only while obj has no Padre yet.
                If .Padre Is Nothing Then
                    For Each tk In CurrentReduction.Tokens
                        Dim sst = tk.Reduction?.Tag
                        ' The identity test matters for pass-through rules, which return a child's
                        ' own object. In Sqlstms, obj is the accumulated list itself; the list
                        ' child is skipped so it never becomes its own parent, and only the new
                        ' statement is linked.
                        If TypeOf sst Is ScriptNode And Not sst Is obj Then
                            With DirectCast(sst, ScriptNode)
                                ' An existing Padre is never replaced, so the first reduction that
                                ' claims a node stays its parent.
                                If (.Padre Is Nothing) Then
                                    .Padre = obj
                                End If
                            End With
                        End If
                    Next
                End If
            End With
        End If
    End Sub
#End Region
#End Region

#Region "Métodos especiales"
    ''' <summary>
    ''' Set by ReadProperty and reset by the constructors; read only through this property.
    ''' </summary>
    Private Property ReadingSingleProperty As Boolean
        Get
            Return _ReadingSingleProperty
        End Get
        Set(value As Boolean)
            _ReadingSingleProperty = value
        End Set
    End Property

    ''' <summary>
    ''' Runs a full parse of the input and reads one property from the single object statement. The
    ''' flag is set before parsing and is not cleared afterwards.
    ''' </summary>
    Public Function ReadProperty(ByVal name As String, ByVal config As Config) As Object
        ReadingSingleProperty = True
        Dim response = DoParse(config)
        If response = ParseMessage.Accept Then
            ' After Accept the root Tag is expected to implement IInstruccion.
            Dim p = DirectCast(CurrentReduction.Tag, IInstruccion)
            ' The null-conditional operators make the result Nothing when there is no single
            ' GenericObjectStm or it has no object.
            Dim o = p.SingleInstruction(Of GenericObjectStm)?.GenericObject
            Return o?.ReadProperty(name, config)
        Else
            ' Any non-Accept result, including Empty for blank input, is thrown using the message
            ' name.
            Throw New ParserException(response.ToString)
        End If
    End Function

    ''' <summary>
    ''' Obtiene el tipo de objeto en su formato de SincroDLite
    ''' </summary>
    Public Function GetSdlTypeName() As String
        ' Uses a fresh default Config, so no caller settings affect this parse.
        Dim config = New Config
        ' Non-Accept results, including Empty, give Nothing instead of an exception.
        If DoParse(config) <> ParseMessage.Accept Then Return Nothing
        ' Items.Single expects exactly one statement. TryCast and the null-conditional chain give
        ' Nothing when that statement is not a GenericObjectStm or lacks an object or type name.
        Return DirectCast(CurrentReduction.Tag, Programa).Items.Single.TryCast(Of GenericObjectStm)()?.GenericObject?.ObjectTypeName?.Key
    End Function

#End Region

#Region "Reglas de tipos y consultas"
    ''' <summary>
    ''' Type name at position 0 and array suffix at 1; the suffix is Nothing when Optionalarray
    ''' matched the empty form.
    ''' </summary>
    Protected Overrides Function CreateRule_Type(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New DataType(Tokens.Item(Of TypeName)(0), Tokens.Item(Of TypeArray)(1))
    End Function

    Protected Overrides Function CreateRule_Optionalarray_Array(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' An array suffix is present; the marker object alone records it.
        Return New TypeArray()
    End Function

    Protected Overrides Function CreateRule_Optionalarray(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' No array suffix; DataType receives Nothing.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Optionaltype(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Optional type present: its single value is passed through.
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Optionaltype2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Optional type absent: Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Positions: name 0, "(" 1, first integer 2, "," 3, second integer 4, ")" 5, array 6. For
    ''' DECIMAL(18,2) the values 18 and 2 are passed.
    ''' </summary>
    Protected Overrides Function CreateRule_Type_Lparen_Integerliteral_Comma_Integerliteral_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New DataType(DirectCast(Tokens.Item(0), TypeName), Tokens.GetInteger(2), Tokens.GetInteger(4), Tokens.Item(Of TypeArray)(6))
    End Function

    Protected Overrides Function CreateRule_Type_Lparen_Integerliteral_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Positions: name 0, "(" 1, integer 2, ")" 3, array 4; for VARCHAR(50) the value 50 is
        ' passed.
        Return New DataType(DirectCast(Tokens.Item(0), TypeName), Tokens.GetInteger(2), Tokens.Item(Of TypeArray)(4))
    End Function

    Protected Overrides Function CreateRule_Type_Lparenmaxrparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' "(MAX)" takes one position, so the array suffix is at 2; MAX maps to Integer.MaxValue as
        ' the size.
        Return New DataType(DirectCast(Tokens.Item(0), TypeName), Integer.MaxValue, Tokens.Item(Of TypeArray)(2))
    End Function

    Protected Overrides Function CreateRule_Type2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Type given by a single TextValue, with no size or array.
        Return New DataType(Tokens.SingleItem(Of TextValue)())
    End Function

    Protected Overrides Function CreateRule_Union_Union(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns the keyword text that Unionstm stores as the combinator.
        Return "UNION"
    End Function

    Protected Overrides Function CreateRule_Union_Union_All(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Same as UNION, with the ALL form kept in the text.
        Return "UNION ALL"
    End Function

    ''' <summary>
    ''' Right-recursive: select at 0, union keyword at 1, rest of the chain at 2. Inner parts reduce
    ''' first, so for "A UNION B UNION ALL C" the UnionStatement starts from C and Add is called for
    ''' B before A.
    ''' </summary>
    Protected Overrides Function CreateRule_Unionstm(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Dim union As UnionStatement = Tokens.Item(Of UnionStatement)(2)
        union.Add(DirectCast(Tokens.Item(0), SelectStm), CStr(Tokens.Item(1)))
        Return union
    End Function

    Protected Overrides Function CreateRule_Unionstm2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Last select of a chain starts a new UnionStatement.
        Return New UnionStatement(DirectCast(Tokens.Item(0), SelectStm))
    End Function

    Protected Overrides Function CreateRule_Selectstm_Select_Semi(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Column-only select: position 1 is the keyword, and the with-list at 0 may be Nothing.
        Dim columns As ColumnsClause = Tokens.Item(Of ColumnsClause)(2)
        Return New SelectStm(DirectCast(Tokens.Item(0), WithList), columns)
    End Function

    Protected Overrides Function CreateRule_Selectstm_Select(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Each optional clause may be Nothing when its empty production matched. Where, Having,
        ' Qualify and Order give Nothing, while an absent GROUP BY gives GroupClause(False).
        Return New SelectStm(DirectCast(Tokens.Item(0), WithList), DirectCast(Tokens.Item(2), ColumnsClause), DirectCast(Tokens.Item(3), FromClause), DirectCast(Tokens.Item(4), WhereClause), DirectCast(Tokens.Item(5), GroupClause), DirectCast(Tokens.Item(6), HavingClause), DirectCast(Tokens.Item(7), QualifyClause), DirectCast(Tokens.Item(8), OrderByList))
    End Function

    Protected Overrides Function CreateRule_Selectstm_Select2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Columns at 2 applied to a nested select source at 3.
        Dim columns As ColumnsClause = Tokens.Item(Of ColumnsClause)(2)
        Dim source As SelectStm = Tokens.Item(Of SelectStm)(3)
        Return New SelectStm(DirectCast(Tokens.Item(0), WithList), columns, source)
    End Function

    Protected Overrides Function CreateRule_Selectstm_Select_Where(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Predicates at 3 filter the nested select source at 4.
        Dim source As SelectStm = Tokens.Item(Of SelectStm)(4)
        Dim predicates As PredicateList = Tokens.Item(Of PredicateList)(3)
        Return New SelectStm(DirectCast(Tokens.Item(0), WithList), predicates, source)
    End Function

    Protected Overrides Function CreateRule_Selectstm(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The combine statement at 1 is passed as its CustomSelect base type.
        Dim combine As CombineStm = DirectCast(Tokens.Item(1), CombineStm)
        Return New SelectStm(DirectCast(Tokens.Item(0), WithList), DirectCast(combine, CustomSelect))
    End Function

    Protected Overrides Function CreateRule_Rows_Column(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Each cell of the single list becomes its own one-cell row: COLUMN(1,2,3) gives the rows
        ' [1], [2] and [3].
        Dim cells As List(Of Cell) = Tokens.Item(Of CellList)(1).Items
        Dim rows As List(Of CellList) = cells.Select(Function(c) New CellList(c)).ToList()
        Dim value As New RowsValue(DirectCast(rows, IEnumerable(Of CellList)))
        ' These per-cell lists are built here, not as reduction tags, so Reduce would not link
        ' them; Padre is set by hand.
        For Each row In rows
            row.Padre = value
        Next
        Return value
    End Function

    Protected Overrides Function CreateRule_Rows_Rows_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Passes up the row list found inside the parentheses at position 2.
        Return Tokens.Item(2)
    End Function

    Protected Overrides Function CreateRule_Rows_Row(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A single row: the cell list at 1 becomes a one-row value.
        Return New RowsValue(Tokens.Item(Of CellList)(1))
    End Function

    Protected Overrides Function CreateRule_Row_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Passes up the cell list between the parentheses.
        Return Tokens.Item(1)
    End Function

    Protected Overrides Function CreateRule_Rowlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Left-recursive: rows built so far come first, and the new row is appended to the same
        ' instance.
        Dim rows As RowsValue = Tokens.FirstItem(Of RowsValue)()
        rows.Items.Add(Tokens.LastItem(Of CellList)())
        Return rows
    End Function

    Protected Overrides Function CreateRule_Rowlist2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' First row of a row list.
        Return New RowsValue(Tokens.Item(Of CellList)(0))
    End Function

    Protected Overrides Function CreateRule_Columns_Times(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The True flag marks the star form, where no column list is given.
        Return New ColumnsClause(CStr(Tokens.Item(0)), DirectCast(Tokens.Item(1), TopStm), True)
    End Function

    Protected Overrides Function CreateRule_Columns(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The column list is found by type rather than position.
        Return New ColumnsClause(CStr(Tokens.Item(0)), DirectCast(Tokens.Item(1), TopStm), Tokens.GetItem(Of ColumnList)())
    End Function

    Protected Overrides Function CreateRule_Topover(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Passes up the single child unchanged.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Top(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' TOP argument at 0 and optional over-window clause at 1.
        Return New TopStm(Tokens.Item(Of TopArgument)(0), Tokens.Item(Of OverWindowClause)(1))
    End Function

    Protected Overrides Function CreateRule_Top2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' No TOP part, so ColumnsClause receives Nothing.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Topargument(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Each of these alternatives carries one ready TopArgument, passed through.
        Return Tokens.SingleItem(Of TopArgument)()
    End Function

    Protected Overrides Function CreateRule_Topargument2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.SingleItem(Of TopArgument)()
    End Function

    Protected Overrides Function CreateRule_Topargument3(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.SingleItem(Of TopArgument)()
    End Function

    Protected Overrides Function CreateRule_Topargument4(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The SKIP form at 0 comes before the TOP form at 1. Only Skip is copied, so "SKIP 5 TOP
        ' 10" gives Top 10, Skip 5, and other fields of the skip argument are dropped.
        Dim top As TopArgument = Tokens.Item(Of TopArgument)(1)
        Dim skip As TopArgument = Tokens.Item(Of TopArgument)(0)
        top.Skip = skip.Skip
        Return top
    End Function

    Protected Overrides Function CreateRule_Topargument5(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.SingleItem(Of TopArgument)()
    End Function

    Protected Overrides Function CreateRule_Rown_Row_Integerliteral(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Dim n As Integer = Tokens.GetInteger(1)
        ' ROW n means take one after skipping n-1: ROW 3 gives Skip 2, Top 1. n is not
        ' range-checked here, so ROW 0 gives Skip -1.
        Return New TopArgument() With {.TopType = TopType.Top, .Top = 1, .Skip = n - 1}
    End Function

    Protected Overrides Function CreateRule_Skipn_Skip_Integerliteral(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Dim n As Integer = Tokens.GetInteger(1)
        ' SKIP n alone: Top 0, Skip n.
        Return New TopArgument() With {.TopType = TopType.Top, .Top = 0, .Skip = n}
    End Function

    Protected Overrides Function CreateRule_Topn_Top_Integerliteral(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Flag from the Percent rules at 2; the count is at 1.
        Dim isPercent As Boolean = Tokens.Item(Of Boolean)(2)
        Dim n As Integer = Tokens.GetInteger(1)
        Return New TopArgument() With {.TopType = TopType.Top, .IsPercent = isPercent, .Top = n}
    End Function

    Protected Overrides Function CreateRule_Duplicates_Duplicates(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The only flag comes before the DUPLICATES keyword, at position 0.
        Dim isOnly As Boolean = Tokens.Item(Of Boolean)(0)
        Return New TopArgument() With {.TopType = TopType.Duplicate, .IsOnly = isOnly}
    End Function

    Protected Overrides Function CreateRule_Only(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Optional ONLY absent gives False, and present gives True;
        ' CreateRule_Duplicates_Duplicates reads it.
        Return False
    End Function

    Protected Overrides Function CreateRule_Only_Only(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Percent(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Optional PERCENT absent gives False, and present gives True;
        ' CreateRule_Topn_Top_Integerliteral reads it.
        Return False
    End Function

    Protected Overrides Function CreateRule_Percent_Percent(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Columnlist_Comma(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Appending to the list is left to ScriptNodeList(Of Column).Nuevo.
        Return ScriptNodeList(Of Column).Nuevo(Tokens)
    End Function

    Protected Overrides Function CreateRule_Columnlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Dim firstColumn As Column = DirectCast(Tokens.Item(0), Column)
        ' A Nothing first column gives an empty ColumnList instead of a list holding Nothing.
        If firstColumn Is Nothing Then
            Return New ColumnList()
        Else
            Return New ColumnList(firstColumn)
        End If
    End Function

    Protected Overrides Function CreateRule_Simplecolumnlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Simple column lists are built the same way as ordinary column lists.
        Return CreateRule_Columnlist(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Simplecolumnlist_Comma(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return CreateRule_Columnlist_Comma(Tokens, config)
    End Function

    Protected Overrides Function CreateRule_Tablealias(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Alias name at 2, materialize target at 1, which is attached to the alias object
        ' returned.
        Dim aliasName As TableAliasName = DirectCast(Tokens.Item(2), TableAliasName)
        aliasName.MaterializeInto = DirectCast(Tokens.Item(1), Materialize)
        Return aliasName
    End Function

    Protected Overrides Function CreateRule_Tablealias2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' No alias: Nothing.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Tablealiasname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New TableAliasName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Whereclause_Where(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New WhereClause(DirectCast(Tokens.Item(1), PredicateList))
    End Function

    Protected Overrides Function CreateRule_Whereclause(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Groupclause_Group_By(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Grouping expressions sit at 2, after GROUP and BY.
        Return New GroupClause(DirectCast(Tokens.Item(2), ExpressionList))
    End Function

    Protected Overrides Function CreateRule_Groupclause_Group_By_All(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' GROUP BY ALL is recorded as the True flag with no expressions.
        Return New GroupClause(True)
    End Function

    Protected Overrides Function CreateRule_Groupclause(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Absent GROUP BY still gives a GroupClause object, with the False flag.
        Return New GroupClause(False)
    End Function

    Protected Overrides Function CreateRule_Orderclause_Order_By(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' ORDER BY passes up the order list at position 2.
        Return Tokens.Item(2)
    End Function

    Protected Overrides Function CreateRule_Orderclause(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Orderlist_Comma(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return ScriptNodeList(Of OrderItem).Nuevo(Tokens)
    End Function

    Protected Overrides Function CreateRule_Orderlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New OrderByList(DirectCast(Tokens.Item(0), OrderItem))
    End Function

    Protected Overrides Function CreateRule_Orderitem(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The sort text is empty when no direction was written, otherwise the ASC or DESC keyword
        ' text.
        Return New OrderItem(DirectCast(Tokens.Item(0), Expression), CStr(Tokens.Item(1)))
    End Function

    Protected Overrides Function CreateRule_Orderitem_All(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The ALL form is an OrderItem with no expression.
        Return New OrderItem()
    End Function

    Protected Overrides Function CreateRule_Sorttype_Asc(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.GetString(0)
    End Function

    Protected Overrides Function CreateRule_Sorttype_Desc(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.GetString(0)
    End Function

    Protected Overrides Function CreateRule_Sorttype(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' No direction written gives an empty string, not Nothing.
        Return String.Empty
    End Function

    Protected Overrides Function CreateRule_Havingclause_Having(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New HavingClause(DirectCast(Tokens.Item(1), PredicateList))
    End Function

    Protected Overrides Function CreateRule_Havingclause(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Predicateconcat_And(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The accumulated list comes first and the new expression last, joined with AND.
        Return PredicateList.Nuevo(DirectCast(Tokens.FirstItem(), PredicateList), DirectCast(Tokens.LastItem(), Expression), TiposUnionFiltros.AND)
    End Function

    Protected Overrides Function CreateRule_Qualifyclause_Qualify(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return New QualifyClause(DirectCast(Tokens.Item(1), PredicateList))
    End Function

    Protected Overrides Function CreateRule_Qualifyclause(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Predicatelistadvanced(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Dim expr As Expression = DirectCast(Tokens.FirstItem(), Expression)
        ' Avoids wrapping a PredicateList inside another one.
        If TypeOf expr Is PredicateList Then
            Return expr
        Else
            Return New PredicateList(expr)
        End If
    End Function

    Protected Overrides Function CreateRule_Emptyableexpressionorpredicatelist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Emptyableexpressionorpredicatelist2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The empty form gives an empty ExpressionList rather than Nothing.
        Return New ExpressionList()
    End Function

    Protected Overrides Function CreateRule_Expressionorpredicatelist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A single expression becomes a one-item ExpressionList.
        Return New ExpressionList(Tokens.SingleItem(Of Expression)())
    End Function
#End Region

End Class
