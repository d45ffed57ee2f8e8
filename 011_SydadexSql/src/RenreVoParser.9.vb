' Turns grammar reductions into syntax-tree objects. Each CreateRule_ override receives the
' children of one grammar rule as Tokens, along with the current Config. It returns the object
' that stands for that rule, and values returned by inner rules come back as child data in outer
' rules, as the casts of Tokens.Item to TableName or IndexNameList show. Many overrides only hand
' one child's value upward, so wrapper rules add no node of their own; the others build
' object-notation lines, UPDATE STATISTICS, extended property, customization, comparison limit and
' bundle nodes. Optional parts reduce to Nothing when absent, and Config.IsParsingCml changes how
' property and object lines are built.
Imports Sydadex.Sql.GoldParser
Partial Friend Class RenreVoParser
    Inherits TemplateParser
    ''' <summary>
    ''' Rule for a property name followed by an equals sign. Under CML parsing, the name is reused
    ''' as an object type and wrapped in a GenericObjectValue with an empty AssignmentList, so an
    ''' ObjectLine comes back; otherwise only a PropertyNameLine is returned. Both branches yield a
    ''' Line subtype, so list rules that cast to Line accept either result.
    ''' </summary>
    Protected Overrides Function CreateRule_Propertynameequal_Set_property_name_equal(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The name is looked up by its type, PropertyName, rather than by position, so the
        ' position of the equals token does not matter.
        Dim newPropertyName = Tokens.LastItem(Of PropertyName)
        Dim newObjectType As ObjectTypeName
        If config.IsParsingCml Then
            ' For example, a property name Foo becomes an object of type Foo with no assignments
            ' yet.
            newObjectType = New ObjectTypeName(newPropertyName.Name)
            Return New ObjectLine(New GenericObjectValue(newObjectType, New AssignmentList()))
        Else
            Return New PropertyNameLine(newPropertyName)
        End If
    End Function


    ''' <summary>
    ''' Both line literal alternatives return their child as a LineLiteral, so callers get the same
    ''' type whichever form matched.
    ''' </summary>
    Protected Overrides Function CreateRule_Lineliteral(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem(Of LineLiteral)
    End Function

    Protected Overrides Function CreateRule_Lineliteral2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem(Of LineLiteral)
    End Function

    ''' <summary>
    ''' Object line with a type name and a trailing string. Outside CML parsing, a type name whose
    ''' DeserializationType is Nothing is treated as a plain property name: the line becomes a
    ''' PropertyNameLine and the string is dropped. In CML mode, or when a deserialization type is
    ''' set, an ObjectLine is built instead.
    ''' </summary>
    Protected Overrides Function CreateRule_Objectline(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim objectTypeName = Tokens.FirstItem(Of ObjectTypeName)
        Dim l As Line
        If Not config.IsParsingCml AndAlso objectTypeName.DeserializationType Is Nothing Then
            l = New PropertyNameLine(objectTypeName)
        Else
            ' DirectCast accepts Nothing, so when the trailing optional string reduced to Nothing
            ' through CreateRule_Optionalstring2, DefaultTextValue stays Nothing. A last child of
            ' any other type throws InvalidCastException.
            l = New ObjectLine(objectTypeName) With {.DefaultTextValue = DirectCast(Tokens.LastItem, StringValue)}
        End If
        Return l
    End Function

    Protected Overrides Function CreateRule_Objectline2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Works like the ObjectLine branch above, but the type comes from a GenericObjectValue
        ' child, so neither CML mode nor DeserializationType is checked.
        Return New ObjectLine(Tokens.FirstItem(Of GenericObjectValue)) With {.DefaultTextValue = DirectCast(Tokens.LastItem, StringValue)}
    End Function

    ''' <summary>
    ''' Optional string present: its child is passed up. The absent form below yields Nothing, which
    ''' the object line rules store as no default text.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionalstring(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Optionalstring2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Longer object line lists are built by ScriptNodeList(Of Line).Nuevo from all the children,
    ''' while the single-line case below wraps one Line in a new ObjectLineList.
    ''' </summary>
    Protected Overrides Function CreateRule_Objectlinelist(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return ScriptNodeList(Of Line).Nuevo(Tokens)
    End Function

    Protected Overrides Function CreateRule_Objectlinelist2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' DirectCast requires the child value to be a Line or Nothing; any other type throws
        ' InvalidCastException.
        Return New ObjectLineList(DirectCast(Tokens.SingleItem, Line))
    End Function

    ''' <summary>
    ''' Children are read by position: 1 is the table, 2 the index list and 3 the full scan option,
    ''' and position 0 is not read. The optional rules below return Nothing for a missing part, and
    ''' DirectCast passes that Nothing into the statement unchanged.
    ''' </summary>
    Protected Overrides Function CreateRule_Updatestatisticsstm_Updatestatistics(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim newStatisticsStm = New UpdateStatisticsStm(DirectCast(Tokens.Item(1), TableName), DirectCast(Tokens.Item(2), IndexNameList), DirectCast(Tokens.Item(3), FullScanOption))
        Return newStatisticsStm
    End Function
    ''' <summary>
    ''' A single index name is wrapped in a new IndexNameList; the comma rule below builds longer
    ''' lists through ScriptNodeList(Of IndexName).Nuevo.
    ''' </summary>
    Protected Overrides Function CreateRule_Indexlist(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New IndexNameList(Tokens.SingleItem(Of IndexName))
    End Function

    Protected Overrides Function CreateRule_Indexlist_Comma(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return ScriptNodeList(Of IndexName).Nuevo(Tokens)
    End Function

    ''' <summary>
    ''' Without a full scan clause, Nothing is returned, so the statement gets no FullScanOption.
    ''' With the clause, an empty FullScanOption is built, and its presence alone carries the
    ''' meaning.
    ''' </summary>
    Protected Overrides Function CreateRule_Fullscanoption(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function
    Protected Overrides Function CreateRule_Fullscanoption_Withfullscan(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New FullScanOption
    End Function
    ''' <summary>
    ''' Without parentheses there is no index list, so Nothing is passed to the statement rule.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionalindexlist(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function
    Protected Overrides Function CreateRule_Optionalindexlist_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Item(1) is the list between the parentheses, which sit at positions 0 and 2.
        Return Tokens.Item(1)
    End Function


    ''' <summary>
    ''' Customization in parentheses: position 0 holds the CustomizationNames value returned by one
    ''' of the Cutomizationname rules below, and position 2 holds the AssignmentList that follows
    ''' the opening parenthesis. CType unboxes the enum from the child's Object value.
    ''' </summary>
    Protected Overrides Function CreateRule_Selectcustomization_Lparen_Rparen(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Dim nombre = CType(Tokens.FirstItem, CustomizationNames)
        Dim lista = Tokens.Item(Of AssignmentList)(2)
        ' Each name selects its own node type, and every node is given both the name and the
        ' assignments. A CustomizationNames value with no Case here throws
        ' NotImplementedException, so adding a name needs both a Cutomizationname rule and a
        ' branch in this Select.
        Select Case nombre
            Case CustomizationNames.FileSqlContent
                Return New SelectFileSqlContentCustomization(nombre, lista)
            Case CustomizationNames.Assertions
                Return New SelectAssertionsCustomization(nombre, lista)
            Case CustomizationNames.FileSystem
                Return New CustomFileSystem(nombre, lista)
            Case Else
                Throw New NotImplementedException
        End Select
    End Function
    ''' <summary>
    ''' The three name rules map each keyword to one enum value, which the Select above switches on.
    ''' </summary>
    Protected Overrides Function CreateRule_Cutomizationname_Cronodollarfilesqlcontent(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return CustomizationNames.FileSqlContent
    End Function
    Protected Overrides Function CreateRule_Cutomizationname_Cronodollarassertions(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return CustomizationNames.Assertions
    End Function
    Protected Overrides Function CreateRule_Cutomizationname_Cronodollarfilesystem(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return CustomizationNames.FileSystem
    End Function

    Protected Overrides Function CreateRule_Executedynamicsqlstm_Execute_Dynamic(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' The SQL to run is taken as the last UnionStatement child, so the keywords before it are
        ' not read.
        Return New ExecuteDynamicSqlStm(Tokens.LastItem(Of UnionStatement))
    End Function

    ''' <summary>
    ''' Parts are found by type rather than by position: the CreateModifiers, the
    ''' ExtendedPropertyName and the ProcedureName.
    ''' </summary>
    Protected Overrides Function CreateRule_Dropextendedpropertystm_Drop_Extended_Property_On_Procedure(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New DropExtendedPropertyStm(Tokens.GetItem(Of CreateModifiers), Tokens.GetItem(Of ExtendedPropertyName), Tokens.GetItem(Of ProcedureName))
    End Function

    Protected Overrides Function CreateRule_Createextendedpropertystm_Create_Extended_Property_On_Procedure_With_Value(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' The first argument is found as a Boolean child, and the property value is the last child
        ' cast to Expression; a last child of another type throws InvalidCastException.
        Return New CreateExtendedPropertyStm(Tokens.GetItem(Of Boolean), Tokens.GetItem(Of ExtendedPropertyName), Tokens.GetItem(Of ProcedureName), DirectCast(Tokens.LastItem, Expression))
    End Function

    Protected Overrides Function CreateRule_Extendedpropertyname_Identifier(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Data(Of String) supplies the identifier's text, which becomes the property name.
        Return New ExtendedPropertyName(Tokens.Data(Of String))
    End Function

    ''' <summary>
    ''' Comparison limit: FirstData(Of String) gives the operator text and GetItem(Of Expression)
    ''' the bound. All three operator rules share this body and differ only in the operator text
    ''' that ends up in the predicate.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionaladditionallimitadvanced_Lt(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ComparisonAdditionalPredicate(Tokens.FirstData(Of String), Tokens.GetItem(Of Expression))
    End Function

    Protected Overrides Function CreateRule_Optionaladditionallimitadvanced_Lteq(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ComparisonAdditionalPredicate(Tokens.FirstData(Of String), Tokens.GetItem(Of Expression))
    End Function

    Protected Overrides Function CreateRule_Optionaladditionallimitadvanced_Eq(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ComparisonAdditionalPredicate(Tokens.FirstData(Of String), Tokens.GetItem(Of Expression))
    End Function

    ''' <summary>
    ''' No advanced limit is given, so Nothing is returned and the enclosing rule receives no
    ''' predicate.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionaladditionallimitadvanced(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' The plain limit rules mirror the advanced ones above and build the same
    ''' ComparisonAdditionalPredicate from the operator text and the expression.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionaladditionallimit_Lt(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ComparisonAdditionalPredicate(Tokens.FirstData(Of String), Tokens.GetItem(Of Expression))
    End Function

    Protected Overrides Function CreateRule_Optionaladditionallimit_Lteq(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ComparisonAdditionalPredicate(Tokens.FirstData(Of String), Tokens.GetItem(Of Expression))
    End Function

    Protected Overrides Function CreateRule_Optionaladditionallimit_Eq(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New ComparisonAdditionalPredicate(Tokens.FirstData(Of String), Tokens.GetItem(Of Expression))
    End Function

    ''' <summary>
    ''' No plain limit is given, so the result is Nothing.
    ''' </summary>
    Protected Overrides Function CreateRule_Optionaladditionallimit(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Bundle_Bundle(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' The bundle clause is present, so its Bundle child is passed up unchanged; the absent
        ' form below yields Nothing.
        Return Tokens.GetItem(Of Bundle)
    End Function

    Protected Overrides Function CreateRule_Bundle(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' The None and Remove keywords map to fixed BundleType values.
    ''' </summary>
    Protected Overrides Function CreateRule_Bundletype_None(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New Bundle(BundleType.None)
    End Function

    Protected Overrides Function CreateRule_Bundletype_Remove(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New Bundle(BundleType.Remove)
    End Function

    Protected Overrides Function CreateRule_Bundletype_Function_Identifier(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        ' Tokens(1) is the identifier after the function keyword. Its data is converted with CStr
        ' and passed to the Bundle constructor that takes a string, not a BundleType.
        Return New Bundle(CStr(Tokens(1).Data))
    End Function

    ''' <summary>
    ''' An empty bundle type defaults to Remove, the same node the explicit Remove rule builds.
    ''' </summary>
    Protected Overrides Function CreateRule_Bundletype(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New Bundle(BundleType.Remove)
    End Function

    ''' <summary>
    ''' The Calculate keyword maps to BundleType.Calculate.
    ''' </summary>
    Protected Overrides Function CreateRule_Bundletype_Calculate(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return New Bundle(BundleType.Calculate)
    End Function

    Public Property Context As Context

    ''' <summary>
    ''' Pass-through alternatives: this and each statement rule below returns SingleItem of its
    ''' children. The node built deeper in the tree therefore reaches the enclosing rule without a
    ''' wrapper.
    ''' </summary>
    Protected Overrides Function CreateRule_Sqlstm(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Sqlstm2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Sqlstm3(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Sqlstm4(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Sqlstm5(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Sqlstm6(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Sqlstm7(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    ''' <summary>
    ''' A statement that is only a semicolon builds no node and yields Nothing.
    ''' </summary>
    Protected Overrides Function CreateRule_Sqlstm_Semi(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Declaration alternatives pass their child on the same way.
    ''' </summary>
    Protected Overrides Function CreateRule_Declarationstm(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Declarationstm2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    ''' <summary>
    ''' Each DDL alternative hands up its child through SingleItem.
    ''' </summary>
    Protected Overrides Function CreateRule_Ddl(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl3(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl4(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl5(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl6(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl7(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl8(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl9(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl11(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml15(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    ''' <summary>
    ''' Create statement alternatives are pass-throughs too; the node comes from the specific create
    ''' rule beneath.
    ''' </summary>
    Protected Overrides Function CreateRule_Createstm(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    Protected Overrides Function CreateRule_Createstm2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    Protected Overrides Function CreateRule_Createstm3(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    Protected Overrides Function CreateRule_Createstm4(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    Protected Overrides Function CreateRule_Createstm5(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    Protected Overrides Function CreateRule_Createstm6(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    Protected Overrides Function CreateRule_Createstm7(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    Protected Overrides Function CreateRule_Createstm8(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    ''' <summary>
    ''' Each DML alternative likewise returns its child unchanged.
    ''' </summary>
    Protected Overrides Function CreateRule_Dml(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml10(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml11(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml12(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml13(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml14(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml3(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml4(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml5(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml6(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml7(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml17(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml18(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml19(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml8(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml9(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl10(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Ddl12(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Createstm9(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dml16(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    ''' <summary>
    ''' The rules that choose between DML and DDL only forward the chosen branch.
    ''' </summary>
    Protected Overrides Function CreateRule_Dmlorddl(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Dmlorddl2(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function
    Protected Overrides Function CreateRule_Dmlorddl3(Tokens As IEnumerable(Of GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    ''' <summary>
    ''' The development alternatives return Tokens.Item(0), the first child by position, instead of
    ''' SingleItem, so any children after the first are not read.
    ''' </summary>
    Protected Overrides Function CreateRule_Development(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Development2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function
    Protected Overrides Function CreateRule_Development3(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function
    Protected Overrides Function CreateRule_Development4(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)

    End Function
    Protected Overrides Function CreateRule_Development5(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function
    Protected Overrides Function CreateRule_Development6(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function
    Protected Overrides Function CreateRule_Development7(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function
    Protected Overrides Function CreateRule_Development8(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function
    Protected Overrides Function CreateRule_Development9(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function
    Protected Overrides Function CreateRule_Development10(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function
    ''' <summary>
    ''' Both query alternatives also forward their first child by position.
    ''' </summary>
    Protected Overrides Function CreateRule_Query(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)

    End Function
    Protected Overrides Function CreateRule_Query2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    ' SELECT DIFFERENCES and the column list of a file are in the grammar but build no node: the
    ' statement is refused as Column_Idendifier is, and the pieces under it pass on what they hold.
    Protected Overrides Function CreateRule_Selectdifferences_Differences_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' The WITH ALL form sets the differences option to True.
    ''' </summary>
    Protected Overrides Function CreateRule_Differencesoptions_With_All(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return True
    End Function

    ''' <summary>
    ''' Without WITH ALL, the differences option is False.
    ''' </summary>
    Protected Overrides Function CreateRule_Differencesoptions(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return False
    End Function

    Protected Overrides Function CreateRule_Filecolumns_Columns_Lparen_Rparen(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' Item(2) is the column list inside the parentheses, which follows the COLUMNS keyword and
        ' the opening parenthesis.
        Return Tokens.Item(2)
    End Function

    Protected Overrides Function CreateRule_Filecolumnlist_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' The comma form passes up its first child, the column before the comma, and does not read
        ' the rest.
        Return Tokens.FirstItem
    End Function

    Protected Overrides Function CreateRule_Filecolumnlist(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' A list of one column passes its child through SingleItem.
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Filecolumn(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' A file column returns its first child, and the second form returns its only child.
        Return Tokens.FirstItem
    End Function

    Protected Overrides Function CreateRule_Filecolumn2(Tokens As IEnumerable(Of Token), config As Config) As Object
        Return Tokens.SingleItem
    End Function

    Protected Overrides Function CreateRule_Columns_Times_Comma(Tokens As IEnumerable(Of Token), config As Config) As Object
        ' SELECT *, x: the asterisk and the columns after it.
        Return New ColumnsClause(CStr(Tokens.Item(0)), DirectCast(Tokens.Item(1), TopStm), DirectCast(Tokens.Item(4), ColumnList)) With {.Asterisk = True}
    End Function
End Class
