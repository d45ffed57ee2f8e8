' Turns parsed grammar productions into syntax-tree objects for control flow, procedures,
' functions, views, tables, columns and constraints. Each CreateRule_ override receives the tokens
' reduced for one production and returns the value that becomes that nonterminal's data in the
' enclosing rule, so a parent rule reads its children by position with Tokens.Item(n) and casts
' them. Keyword and punctuation positions are skipped by index, so each index must match the token
' order of the production it serves. Optional productions return Nothing, False or a default enum
' member for their parents to consume. Recursive list productions hand the whole token sequence to
' ScriptNodeList(Of T).Nuevo or append to the list already built.
Imports Sydadex.Sql.GoldParser

Friend Partial Class RenreVoParser
    Inherits TemplateParser

    ''' <summary>
    ''' The As keyword yields an empty string; rules that contain it skip its position, as
    ''' CreateRule_Procedure skips index 3 and CreateRule_View skips index 1.
    ''' </summary>
    Protected Overrides Function CreateRule_As(ByVal Tokens As System.Collections.Generic.IEnumerable(Of Token), ByVal config As Config) As Object
        Return ""
    End Function
#Disable Warning IDE1006 ' Estilos de nombres
    ' Soloifstm : IF Expression ScriptNode
    Protected Overrides Function CreateRule_Soloifstm_If(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Index 0 is the IF keyword, so the condition sits at 1 and the body at 2; the
        ' two-argument constructor builds an IfStatement with no else branch.
        Return New IfStatement(CType(Tokens.Item(1), Expression), CType(Tokens.Item(2), ScriptNode))
    End Function

    ' Ifelsestm : IF Expression ScriptNode Else ScriptNode
    Protected Overrides Function CreateRule_Ifelsestm_If(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Index 3 holds whatever the Else nonterminal produced: Nothing from the empty Else rule,
        ' or the branch node passed up by CreateRule_Else_Else.
        Return New IfStatement(CType(Tokens.Item(1), Expression), CType(Tokens.Item(2), ScriptNode), CType(Tokens.Item(3), ScriptNode))
    End Function

    ' Else :
    Protected Overrides Function CreateRule_Else(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' An empty Else yields Nothing, so an if/else built from it receives Nothing as its third
        ' argument.
        Return Nothing
    End Function

    ' Else : Else ScriptNode
    Protected Overrides Function CreateRule_Else_Else(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Drops the ELSE keyword at index 0 and passes the branch node at index 1 up unchanged.
        Return Tokens.Item(1)
    End Function

    ' Whilestm : WHILE Expression ScriptNode
    Protected Overrides Function CreateRule_Whilestm_While(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Index 0 is the WHILE keyword; condition at 1, loop body at 2.
        Return New WhileStm(CType(Tokens.Item(1), Expression), CType(Tokens.Item(2), ScriptNode))
    End Function

    ' Breakstm : BREAK
    Protected Overrides Function CreateRule_Breakstm_Break(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The node carries no data because the production has only the keyword.
        Return New BreakStm()
    End Function

    ' Columnnamelist : ColumnName
    Protected Overrides Function CreateRule_Columnnamelist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Seeds a one-element list from the single ColumnName in the reduction; the recursive rule
        ' below extends it.
        Return New ColumnNameList(Tokens.GetItem(Of ColumnName)())
    End Function

    ' Columnnamelist : Columnnamelist CommaP ColumnName
    Protected Overrides Function CreateRule_Columnnamelist_Comma(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The full token sequence (existing list, separator, new name) goes to Nuevo, which builds
        ' the combined list for longer column name lists.
        Return ScriptNodeList(Of ColumnName).Nuevo(Tokens)
    End Function

    ' Columnname : Identifier
    Protected Overrides Function CreateRule_Columnname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The identifier text at index 0 becomes the column name as written.
        Return New ColumnName(Tokens.GetString(0))
    End Function

    ' Columnalias : Columnname Columndefinition
    Protected Overrides Function CreateRule_Columnalias(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Positions 1 and 2 are read as the name and definition of the alias.
        Dim aliasName = Tokens.Item(Of ColumnName)(1)
        Dim aliasDefinition = Tokens.Item(Of ColumnDefinition)(2)
        Return New ColumnAlias(aliasName, aliasDefinition)
    End Function

    ' Columnalias : Columnname 
    Protected Overrides Function CreateRule_Columnalias2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The single-name form produces no alias object, so the parent receives Nothing.
        Return Nothing
    End Function

    ' Createprocedurestm : CREATE Optionalprocedurename Procedure
    Protected Overrides Function CreateRule_Createprocedurestm_Create_Procedure(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The Procedure built by CreateRule_Procedure is taken from index 4 and its ProcedureType
        ' is set from index 2 before wrapping, so that object is changed in place.
        Dim uP = Tokens.Item(Of Procedure)(4)
        uP.ProcedureType = Tokens.Item(Of ProcedureType)(2)
        ' CBool turns the value at index 1 into the flag; a Nothing value converts to False under
        ' Visual Basic rules.
        Return New CreateProcedureStm(uP, CBool(Tokens.Item(1)))
    End Function

    ' Dropprocedurestm : DROP PROCEDURE CreateModifiers Procedurename
    Protected Overrides Function CreateRule_Dropprocedurestm_Drop_Procedure(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Indices 0 and 1 are the two keywords; the name at 3 is passed before the modifiers at 2,
        ' reversing their token order.
        Return New DropProcedureStm(CType(Tokens.Item(3), ProcedureName), CType(Tokens.Item(2), CreateModifiers))
    End Function

    ' Dropfunctionstm : DROP FUNCTION CreateModifiers Functionname
    Protected Overrides Function CreateRule_Dropfunctionstm_Drop_Function(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Same layout as the procedure drop: name from index 3 first, modifiers from index 2
        ' second.
        Return New DropFunctionStm(CType(Tokens.Item(3), FunctionName), CType(Tokens.Item(2), CreateModifiers))
    End Function

    ' Procedurename : Identifier
    Protected Overrides Function CreateRule_Procedurename_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The identifier's data is read as a String and wrapped as the procedure name.
        Return New ProcedureName(Tokens.Data(Of String)())
    End Function

    ' Propertyname : Reservedword
    Protected Overrides Function CreateRule_Propertyname(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' CStr converts the single child's value, which for the Reservedword production is the raw
        ' token data, into the property name text.
        Return New PropertyName(CStr(Tokens.SingleItem))
    End Function

    ' Reservedword : TO
    Protected Overrides Function CreateRule_Reservedword_To(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns the token data itself rather than a node, so the enclosing Propertyname rule can
        ' convert it with CStr.
        Return Tokens.AllData
    End Function

    ' Optionalprocedurename : Procedurename
    Protected Overrides Function CreateRule_Optionalprocedurename(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Passes the procedure name up unchanged when one is present.
        Return Tokens.FirstItem
    End Function

    ' Optionalprocedurename : 
    Protected Overrides Function CreateRule_Optionalprocedurename2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' An omitted name yields Nothing for the parent to handle.
        Return Nothing
    End Function

    ' Functionname : Identifier
    Protected Overrides Function CreateRule_Functionname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Precedence is custom name first, then aggregate, then plain function name.
        Dim name = Tokens.GetString(0)
        Dim customFunctionName = FunctionName.CreateCustomFunctionName(name)
        ' Membership is checked on the upper-invariant form, so "sum" and "Sum" match alike if the
        ' set holds "SUM"; the node still keeps the original casing in name. This is computed even
        ' when a custom name wins.
        Dim isAggregateFunction = AggregationFunctionName.AllAggregateFuncions.Contains(name.ToUpperInvariant)
        ' When CreateCustomFunctionName returns an object, that object is returned and the
        ' aggregate check result is ignored.
        If Not customFunctionName Is Nothing Then
            Return customFunctionName
        ElseIf isAggregateFunction Then
            Return New AggregationFunctionName(name)
        Else
            Return New FunctionName(name)
        End If
    End Function
    ' Procedureparams : 
    Protected Overrides Function CreateRule_Procedureparams(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Without parentheses the parameter list is Nothing, and CreateRule_Procedure passes that
        ' Nothing into the Procedure constructor.
        Return Nothing
    End Function

    ' Procedureparams : Lparen Parameterlist Rparen
    Protected Overrides Function CreateRule_Procedureparams_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Strips the parentheses at 0 and 2 and passes the parameter list up.
        Return Tokens.Item(1)
    End Function

    ' Procedure : Functionname Procedureparams WithoutLogger As ProcedureBody
    Protected Overrides Function CreateRule_Procedure(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Index 3 is the As keyword and is skipped; the body at 4 is cast to IProcedureBody, so
        ' each node the three Procedurebody rules pass through must implement it or the cast
        ' throws InvalidCastException.
        Return New Procedure(CType(Tokens.Item(0), ProcedureName), CType(Tokens.Item(1), ParameterIdentifierList), CType(Tokens.Item(2), WithoutLogger), CType(Tokens.Item(4), IProcedureBody))
    End Function


    ' Procedurebody : Scriptnode
    Protected Overrides Function CreateRule_Procedurebody(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Pass-through: the script node becomes the procedure body.
        Return Tokens.Item(0)
    End Function

    ' Procedurebody : Objectliteral
    Protected Overrides Function CreateRule_Procedurebody2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Pass-through: the object literal becomes the procedure body.
        Return Tokens.Item(0)
    End Function

    ' Procedurebody : UnionStatement
    Protected Overrides Function CreateRule_Procedurebody3(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Pass-through: the union statement becomes the procedure body.
        Return Tokens.Item(0)
    End Function

    ' Createfunctionstm : CREATE Optionalfunctionname Function
    Protected Overrides Function CreateRule_Createfunctionstm_Create_Function(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The FunctionDefinition sits at index 3 and the Boolean flag comes from index 1 via
        ' CBool.
        Return New CreateFunctionStm(CType(Tokens.Item(3), FunctionDefinition), CBool(Tokens.Item(1)))
    End Function

    ' Function : Functionname Lparen Parameterlist Rparen RETURNS Datatype 
    Protected Overrides Function CreateRule_Function_Lparen_Rparen_Returns(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Name at 0, parameters at 2, return type at 5 and body at 7; positions 1, 3, 4 and 6 hold
        ' punctuation and keywords.
        Return New FunctionDefinition(CType(Tokens.Item(0), FunctionName), CType(Tokens.Item(2), ParameterIdentifierList), CType(Tokens.Item(5), DataType), CType(Tokens.Item(7), ScriptNode))
    End Function

    ' Function : Functionname Lparen Parameterlist Rparen RETURNS TABLE 
    Protected Overrides Function CreateRule_Function_Lparen_Rparen_Returns_Table(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Table-returning form uses the overload taking a UnionStatement from index 7 instead of a
        ' return type and script body.
        Return New FunctionDefinition(CType(Tokens.Item(0), FunctionName), CType(Tokens.Item(2), ParameterIdentifierList), CType(Tokens.Item(7), UnionStatement))
    End Function
    ' Parameter :  VariableSqlValue
    Protected Overrides Function CreateRule_Parameter(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A bare variable parameter has no data type, no default and is not optional.
        Return New ParameterIdentifier(CType(Tokens.Item(0), VariableName), Nothing, Nothing, False)
    End Function

    ' Parameter : VariableSqlValue Datatype Defaultvalue Optionalmodifier
    Protected Overrides Function CreateRule_Parameter2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The modifier at index 3 is converted with CBool, so an absent modifier producing Nothing
        ' becomes False.
        Return New ParameterIdentifier(CType(Tokens.Item(0), VariableName), CType(Tokens.Item(1), DataType), CType(Tokens.Item(2), DefaultValue), CBool(Tokens.Item(3)))
    End Function

    ' Parameterlist : Parameter
    Protected Overrides Function CreateRule_Parameterlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Seeds a parameter list holding one parameter.
        Return New ParameterIdentifierList(CType(Tokens.Item(0), ParameterIdentifier))
    End Function

    ' Parameterlist : 
    Protected Overrides Function CreateRule_Parameterlist2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' An empty parameter list is an empty list object, not Nothing.
        Return New ParameterIdentifierList()
    End Function

    ' Parameterlist : Parameterlist Comma Parameter
    Protected Overrides Function CreateRule_Parameterlist_Comma(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Nuevo receives the existing list, the comma and the new parameter and builds the
        ' extended list.
        Return ScriptNodeList(Of ParameterIdentifier).Nuevo(Tokens)
    End Function

    ''' <summary>
    ''' Wraps the parameter list taken from index 2, after the two leading tokens, as an
    ''' object-literal ParameterList.
    ''' </summary>
    Protected Overrides Function CreateRule_Objectliteral_Parameter_list_Lparen_Rparen(ByVal Tokens As System.Collections.Generic.IEnumerable(Of Token), ByVal config As Config) As Object
        Return New ParameterList(CType(Tokens.Item(2), ParameterIdentifierList))
    End Function

    ' Defaultvalue : 
    Protected Overrides Function CreateRule_Defaultvalue(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' No default yields Nothing, which ParameterIdentifier receives as its default.
        Return Nothing
    End Function

    ' Defaultvalue : Eq Expression
    Protected Overrides Function CreateRule_Defaultvalue_Eq(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Index 0 is the equals sign; the expression at 1 becomes the default.
        Return New DefaultValue(CType(Tokens.Item(1), Expression))
    End Function

    ' Returnstm : RETURN Expression
    Protected Overrides Function CreateRule_Returnstm_Return(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Index 0 is the RETURN keyword; the returned expression is at 1.
        Return New ReturnStm(CType(Tokens.Item(1), Expression))
    End Function

    ' Returnstm : RETURN
    Protected Overrides Function CreateRule_Returnstm_Return2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A bare RETURN builds a ReturnStm with a Nothing expression.
        Return New ReturnStm(Nothing)
    End Function

    ' Createviewstm : CREATE View
    Protected Overrides Function CreateRule_Createviewstm_Create_View(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The View node is read from index 3 and the flag from index 1 via CBool.
        Return New CreateViewStatement(CType(Tokens.Item(3), View), CBool(Tokens.Item(1)))
    End Function

    'View : viewname As ScriptNode
    Protected Overrides Function CreateRule_View(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Index 1 is the As keyword; view name at 0, defining node at 2.
        Return New View(CType(Tokens.Item(0), ViewName), CType(Tokens.Item(2), ScriptNode))
    End Function

    ' Viewname : Identifier
    Protected Overrides Function CreateRule_Viewname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' CStr converts the token data into the view name text.
        Return New ViewName(CStr(Tokens.Data))
    End Function

    ' Dropviewstm : DROP VIEW CreateModifiers Viewname
    Protected Overrides Function CreateRule_Dropviewstm_Drop_View(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Name from index 3 is passed before the modifiers at index 2.
        Return New DropViewStm(CType(Tokens.Item(3), ViewName), CType(Tokens.Item(2), CreateModifiers))
    End Function

    ' Createtablestm : CREATEtablename OraLterOrReplace TABLE Ifnotexists tablename Lparen createColumnList Rparen Optionalrows
    Protected Overrides Function CreateRule_Createtablestm_Create_Table_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The constructor takes indices 2, 5, 7 and 9, then the object initializer sets IfNotExits
        ' from index 4 and TipoCreateTable from index 1; index 9 is Nothing when the row list is
        ' omitted.
        Return New CreateTable(CBool(Tokens.Item(2)), CType(Tokens.Item(5), TableName), CType(Tokens.Item(7), CreateColumnList), CType(Tokens.Item(9), RowsValue)) With {
        .IfNotExits = CBool(Tokens.Item(4)), .TipoCreateTable = CType(Tokens.Item(1), CreateTableType)}
    End Function

    ' Createtablestm : Create Table Ifnotexists tablename As select stm
    Protected Overrides Function CreateRule_Createtablestm_Create_Table(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Same positions as the column-list form, but index 7 is cast to SelectStm and the
        ' overload without row values is used.
        Return New CreateTable(CBool(Tokens.Item(2)), CType(Tokens.Item(5), TableName), CType(Tokens.Item(7), SelectStm)) With {
        .IfNotExits = CBool(Tokens.Item(4)), .TipoCreateTable = CType(Tokens.Item(1), CreateTableType)}
    End Function

    ' Fact : 
    Protected Overrides Function CreateRule_Fact(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' An empty Fact yields False, which parents read with CBool.
        Return False
    End Function

    ' Fact : Fact
    Protected Overrides Function CreateRule_Fact_Fact(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A present Fact keyword yields True.
        Return True
    End Function

    ' Optionalrows : Lparen Values Rparen
    Protected Overrides Function CreateRule_Optionalrows(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The single RowsValue child is returned; the parentheses are not part of the result.
        Return Tokens.SingleItem(Of RowsValue)()
    End Function

    ' Optionalrows : 
    Protected Overrides Function CreateRule_Optionalrows2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Omitted rows yield Nothing, passed as the RowsValue argument of CreateTable.
        Return Nothing
    End Function

    ' Ifnotexists : 
    Protected Overrides Function CreateRule_Ifnotexists(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Default False feeds IfNotExits through CBool(Tokens.Item(4)) in the create-table rules.
        Return False
    End Function

    ' Ifnotexists : IF Not Exists
    Protected Overrides Function CreateRule_Ifnotexists_If_Not_Exists(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Any IF NOT EXISTS clause sets the flag to True.
        Return True
    End Function

    ' OraLterOrReplace : 
    Protected Overrides Function CreateRule_Oralterorreplace(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Plain CREATE maps to CreateTableType.Create; the create-table rules read this enum from
        ' index 1.
        Return CreateTableType.Create
    End Function

    ' OraLterOrReplace : OR ALTER
    Protected Overrides Function CreateRule_Oralterorreplace_Or_Alter(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' OR ALTER maps to CreateOrAlter.
        Return CreateTableType.CreateOrAlter
    End Function

    ' OraLterOrReplace : OR REPLACE
    Protected Overrides Function CreateRule_Oralterorreplace_Or_Replace(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' OR REPLACE maps to CreateOrReplace.
        Return CreateTableType.CreateOrReplace
    End Function
    ' Createcolumnlist : Createcolumn
    Protected Overrides Function CreateRule_Createcolumnlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Seeds the list typed as ICreateColumn so both column definitions and table constraints
        ' can share it.
        Return New CreateColumnList(CType(Tokens.Item(0), ICreateColumn))
    End Function

    ' Createcolumnlist : Createcolumnlist Comma Createcolumn
    Protected Overrides Function CreateRule_Createcolumnlist_Comma(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Nuevo builds the extended list from the previous list, comma and new entry; both
        ' Createcolumn forms must yield ICreateColumn objects.
        Return ScriptNodeList(Of ICreateColumn).Nuevo(Tokens)
    End Function

    ' Createcolumn : Columnname Columndefinition
    Protected Overrides Function CreateRule_Createcolumn(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns the ColumnDefinition child, which already carries its name from
        ' CreateRule_Columndefinition.
        Return Tokens.SingleItem(Of ColumnDefinition)()
    End Function

    ' Createcolumn : Constraint
    Protected Overrides Function CreateRule_Createcolumn2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns the TableConstraint child so a constraint can stand as a list entry.
        Return Tokens.SingleItem(Of TableConstraint)()
    End Function

    ' Columndefinition : Columnname Buildincolumntype Collation Optionalconstraintlist
    Protected Overrides Function CreateRule_Columndefinition(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The Createcolumndefinition rules build a ColumnDefinition without a name, so the name is
        ' attached here to the object taken from index 1, changing it in place.
        Dim col = Tokens.Item(Of ColumnDefinition)(1)
        col.ColumnName = Tokens.FirstItem(Of ColumnName)()
        Return col
    End Function


    ' Createcolumndefinition : AS expression
    Protected Overrides Function CreateRule_Createcolumndefinition_As(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The expression is the last item, after the AS keyword, and defines a computed column.
        Return New ColumnDefinition(Tokens.LastItem(Of Expression)())
    End Function

    ' Createcolumndefinition : Datatype Collation Optionalconstraintlist
    Protected Overrides Function CreateRule_Createcolumndefinition(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Data type, collation and constraint list are read from positions 0, 1 and 2; an omitted
        ' constraint list arrives as Nothing.
        Return New ColumnDefinition(CType(Tokens.Item(0), DataType), CType(Tokens.Item(1), Collation), CType(Tokens.Item(2), ConstraintList))
    End Function

    ' Optionalconstraintlist : Constraintlist
    Protected Overrides Function CreateRule_Optionalconstraintlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Passes the constraint list up unchanged.
        Return Tokens.SingleItem
    End Function

    ' Optionalconstraintlist : 
    Protected Overrides Function CreateRule_Optionalconstraintlist2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' No constraints yields Nothing for ColumnDefinition.
        Return Nothing
    End Function


    ' Tableconstraint : CONSTRAINT Optionalconstraintname Constraint
    Protected Overrides Function CreateRule_Tableconstraint_Constraint(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The name at index 1 may be Nothing when omitted; the constraint body is taken from index
        ' 2.
        Return New TableConstraint(ConstraintType.Constraint, CType(Tokens.Item(1), ConstraintName), Tokens.Item(Of Constraint)(2))
    End Function

    ' Tableconstraint : CONSTRAINT Optionalconstraintname Indexdef
    Protected Overrides Function CreateRule_Tableconstraint_Index(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Same shape as the constraint form, but tagged ConstraintType.Index and still reading
        ' index 2 as a Constraint.
        Return New TableConstraint(ConstraintType.Index, CType(Tokens.Item(1), ConstraintName), Tokens.Item(Of Constraint)(2))
    End Function

    ' Tableconstraint : Constraint
    Protected Overrides Function CreateRule_Tableconstraint(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Without the CONSTRAINT keyword there is no name, so Nothing is passed and the body sits
        ' at index 0.
        Return New TableConstraint(ConstraintType.Constraint, Nothing, Tokens.Item(Of Constraint)(0))
    End Function

    ''' <summary>
    ''' Passes the constraint name up when present.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionalconstraintname(ByVal Tokens As System.Collections.Generic.IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.FirstItem
    End Function
    ''' <summary>
    ''' An omitted constraint name yields Nothing, which TableConstraint receives as its name.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionalconstraintname2(ByVal Tokens As System.Collections.Generic.IEnumerable(Of Token), ByVal config As Config) As Object
        Return Nothing
    End Function
    ' Tableconstraintdefinition : UniqueConstraint
    Protected Overrides Function CreateRule_Tableconstraintdefinition(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns the UniqueConstraint child as the definition.
        Return Tokens.SingleItem(Of UniqueConstraint)()
    End Function

    ' Tableconstraintdefinition : Foreignconstraint
    Protected Overrides Function CreateRule_Tableconstraintdefinition2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns the ForeignConstraint child as the definition.
        Return Tokens.SingleItem(Of ForeignConstraint)()
    End Function

    ' Tableconstraintdefinition : Defaultconstraint
    Protected Overrides Function CreateRule_Tableconstraintdefinition3(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns the DefaultColumnConstraint child as the definition.
        Return Tokens.SingleItem(Of DefaultColumnConstraint)()
    End Function

    ' Tableconstraintdefinition : Checkconstraint
    Protected Overrides Function CreateRule_Tableconstraintdefinition4(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Returns the CheckConstraint child as the definition.
        Return Tokens.SingleItem(Of CheckConstraint)()
    End Function

    ' Constraintlist : Tableconstraint
    Protected Overrides Function CreateRule_Constraintlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Nuevo builds the constraint list from the reduced tokens.
        Return ScriptNodeList(Of Constraint).Nuevo(Tokens)
    End Function

    ' Constraintlist2 : Columnconstraint
    Protected Overrides Function CreateRule_Constraintlist2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Seeds a ConstraintList holding one constraint from index 0.
        Return New ConstraintList(CType(Tokens.Item(0), Constraint))
    End Function

    ' Columnconstraint : Nullnotnull
    Protected Overrides Function CreateRule_Columnconstraint(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Each Columnconstraint variant passes its only child up unchanged.
        Return Tokens.Item(0)
    End Function

    ' Columnconstraint2 : Identityconstraint
    Protected Overrides Function CreateRule_Columnconstraint2(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(0)
    End Function

    ' Columnconstraint3 : Columnuniquetype
    Protected Overrides Function CreateRule_Columnconstraint3(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(0)
    End Function

    ' Columnconstraint4 : Defaultconstraint
    Protected Overrides Function CreateRule_Columnconstraint4(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(0)
    End Function

    ' Columnconstraint5 : Checkconstraint
    Protected Overrides Function CreateRule_Columnconstraint5(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(0)
    End Function

    ' Columnconstraint6 : Foreignconstraint
    Protected Overrides Function CreateRule_Columnconstraint6(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        Return Tokens.Item(0)
    End Function

    ' Nullnotnull : NOT NULL
    Protected Overrides Function CreateRule_Nullnotnull_Not_Null(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The constraint records its kind as the fixed text "NOT NULL".
        Return New NullNotNullConstraint("NOT NULL")
    End Function

    ' Nullnotnull : NULL
    Protected Overrides Function CreateRule_Nullnotnull_Null(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The constraint records its kind as the fixed text "NULL".
        Return New NullNotNullConstraint("NULL")
    End Function

    ' Identityconstraint : AUTO_INCREMENT
    Protected Overrides Function CreateRule_Identityconstraint_Auto_increment(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Records the AUTO_INCREMENT keyword as the constraint text.
        Return New IdentityConstraint("AUTO_INCREMENT")
    End Function

    ' Identityconstraint : IDENTITY
    Protected Overrides Function CreateRule_Identityconstraint_Identity(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Keyword-only IDENTITY uses the single-argument constructor.
        Return New IdentityConstraint("IDENTITY")
    End Function

    ' Identityconstraint : IDENTITY Lparen Comma Rparen
    Protected Overrides Function CreateRule_Identityconstraint_Identity_Lparen_Comma_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The values at indices 2 and 4 are converted with CInt; indices 1, 3 and 5 are
        ' parenthesis and comma tokens.
        Return New IdentityConstraint("IDENTITY", CInt(Tokens.Item(2)), CInt(Tokens.Item(4)))
    End Function

    ' Integervalue : IntegerLiteral
    Protected Overrides Function CreateRule_Integervalue_Integerliteral(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The literal at index 0 is returned as an integer.
        Return Tokens.GetInteger(0)
    End Function

    ' Integervalue : Minus IntegerLiteral
    Protected Overrides Function CreateRule_Integervalue_Minus_Integerliteral(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Index 0 is the minus sign, so the literal at 1 is negated: "-5" yields -5.
        Return -Tokens.GetInteger(1)
    End Function

    ' Integervalue : Plus IntegerLiteral
    Protected Overrides Function CreateRule_Integervalue_Plus_Integerliteral(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' A leading plus leaves the literal's value unchanged.
        Return Tokens.GetInteger(1)
    End Function

    ' Uniquetype : PRIMARY KEY
    Protected Overrides Function CreateRule_Uniquetype_Primary_Key(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' PRIMARY KEY maps to UniqueType.PrimaryKey.
        Return UniqueType.PrimaryKey
    End Function

    ' Uniquetype : UNIQUE 
    Protected Overrides Function CreateRule_Uniquetype_Unique(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' UNIQUE maps to UniqueType.Unique.
        Return UniqueType.Unique
    End Function

    ' Uniquetype : 
    Protected Overrides Function CreateRule_Uniquetype_Nonunique(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' An absent keyword means the index is NonUnique.
        Return UniqueType.NonUnique
    End Function

    ' Clusteredtype : 
    Protected Overrides Function CreateRule_Clusteredtype(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' An absent keyword maps to ClusteredType.None.
        Return ClusteredType.None
    End Function

    ' Clusteredtype : CLUSTERED
    Protected Overrides Function CreateRule_Clusteredtype_Clustered(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' CLUSTERED maps to ClusteredType.Clustered.
        Return ClusteredType.Clustered
    End Function

    ' Clusteredtype : NONCLUSTERED
    Protected Overrides Function CreateRule_Clusteredtype_Nonclustered(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' NONCLUSTERED maps to ClusteredType.NonClustered.
        Return ClusteredType.NonClustered
    End Function
    ''' <summary>
    ''' An omitted column list yields an empty ConstraintColumnList rather than Nothing.
    ''' </summary>
    Protected Overrides Function CreateRule_Constraintcolumns(ByVal Tokens As System.Collections.Generic.IEnumerable(Of Token), ByVal config As Config) As Object
        Return New ConstraintColumnList()
    End Function

    ' Columnconstraints : Lparen Constraintcolumnlist Rparen
    Protected Overrides Function CreateRule_Constraintcolumns_Lparen_Rparen(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Strips the parentheses and passes up the list built by the Constraintcolumnlist rules.
        Return Tokens.Item(1)
    End Function

    ' Constraintcolumnlist : Constraintcolumn
    Protected Overrides Function CreateRule_Constraintcolumnlist(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Starts a new list holding the first column.
        Dim columnList As New ConstraintColumnList()
        columnList.AddConstraintColumn(CType(Tokens.Item(0), ConstraintColumn))
        Return columnList
    End Function

    ' Constraintcolumnlist : Constraintcolumnlist Constraintcolumn
    Protected Overrides Function CreateRule_Constraintcolumnlist_Comma(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' Appends to the list built so far and returns the same instance; index 1 is the
        ' separator, so the new column is read from index 2.
        Dim columnList = CType(Tokens.Item(0), ConstraintColumnList)
        columnList.AddConstraintColumn(CType(Tokens.Item(2), ConstraintColumn))
        Return columnList
    End Function

    ' Constraintname : Identifier
    Protected Overrides Function CreateRule_Constraintname_Identifier(ByVal Tokens As IEnumerable(Of Token), ByVal config As Config) As Object
        ' The identifier text at index 0 becomes the constraint name.
        Return New ConstraintName(Tokens.GetString(0))
    End Function
#Enable Warning IDE1006 ' Estilos de nombres
End Class
