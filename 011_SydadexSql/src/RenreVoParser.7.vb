' Builds the tree values for a SQL-like script language, one grammar production at a time, as one
' part of the partial RenreVoParser class. Each override receives the matched symbols of its
' production as Tokens, plus the Config, and returns one of three things: a new node, a plain
' marker (String, Boolean, Nothing or a TipoBulkInsert member), or one of its child values
' unchanged. Optional clauses return Nothing, False or an empty ListValue when they are absent, so
' the larger nodes built from Tokens.Item slots receive these defaults. List rules grow a list by
' reusing the list already built for the left part and appending the newest element. Config is
' read only by the file-location rules, which pass its BaseDirectory on to FileLiteralValue.
Imports Sydadex.Sql.GoldParser

Partial Friend Class RenreVoParser
    Inherits TemplateParser

    ''' <summary>
    ''' The ON/OFF rules return the keyword text, not a Boolean. Onoff_On and Onoff_Off return the
    ''' same two strings, and a bare Onoff returns Nothing.
    ''' </summary>
    Protected Overrides Function CreateRule_Databaseparametervalue_Off(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return "OFF"
    End Function

    Protected Overrides Function CreateRule_Databaseparametervalue_On(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return "ON"
    End Function

    ''' <summary>
    ''' The name, type name and user name rules all build their node from the text of the single
    ''' token at index 0.
    ''' </summary>
    Protected Overrides Function CreateRule_Dbname_Identifier(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New DbName(Tokens.GetString(0))
    End Function

    ''' <summary>
    ''' The arguments do not follow token order: symbols 3 and 5 go first, and symbol 2 goes last
    ''' after CInt. That symbol's value must be something CInt can convert, or the conversion throws
    ''' while parsing.
    ''' </summary>
    Protected Overrides Function CreateRule_Dropindexstm_Drop_Index_On(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New DropIndexStm(Tokens.Item(3), Tokens.Item(5), CInt(Tokens.Item(2)))
    End Function

    ''' <summary>
    ''' The optional DEFAULT keyword becomes a flag: False when it is absent and True when it is
    ''' present.
    ''' </summary>
    Protected Overrides Function CreateRule_Default(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return False
    End Function

    Protected Overrides Function CreateRule_Default_Default(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return True
    End Function

    ''' <summary>
    ''' A missing WITHOUT LOGGER clause yields Nothing rather than False. Code that reads this slot
    ''' must test for a WithoutLogger instance, not for a Boolean.
    ''' </summary>
    Protected Overrides Function CreateRule_Withoutlogger(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Withoutlogger_Without_Logger(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New WithoutLogger()
    End Function

    Protected Overrides Function CreateRule_Createdatabasestm_Create_Database(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The constructor gets symbol 3 before symbol 2, followed by symbol 4.
        Return New CreateDatabaseStm(Tokens.Item(3), Tokens.Item(2), Tokens.Item(4))
    End Function

    Protected Overrides Function CreateRule_Createlinkedserverstm_Create_Linkedserver_With_Lparen_Rparen(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Symbols 3 and 2 are also swapped here. Symbol 6 is the third argument.
        Return New CreateLinkedServerStm(Tokens.Item(3), Tokens.Item(2), Tokens.Item(6))
    End Function

    Protected Overrides Function CreateRule_Usedatabasestm_Use(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Index 1 skips the USE keyword at index 0.
        Return New UseDatabaseStm(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Typename_Identifier(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New TypeName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Username_Identifier(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New UserName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Bulkinsertstm_Bulk_Insert_From(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' CType needs the first symbol's value to be a TipoBulkInsert, which is what the three
        ' Truncateordeleteand rules return. Any other value makes the cast throw.
        Return New BulkInsertStm(CType(Tokens.Item(0), TipoBulkInsert), Tokens.Item(4), Tokens.Item(6), Tokens.Item(7))
    End Function

    Protected Overrides Function CreateRule_Bulkparameter(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' A parameter written without "=" gets Nothing as its value. The Eq form takes the value
        ' from index 2, past the "=" at index 1.
        Return New BulkParameter(Tokens.Item(0), Nothing)
    End Function

    Protected Overrides Function CreateRule_Bulkparameter_Eq(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New BulkParameter(Tokens.Item(0), Tokens.Item(2))
    End Function

    ''' <summary>
    ''' A single parameter starts a new BulkParameterList. The comma form hands every token,
    ''' separator included, to ScriptNodeList(Of BulkParameter).Nuevo, which builds the result.
    ''' </summary>
    Protected Overrides Function CreateRule_Bulkparameterlist(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New BulkParameterList(Tokens.Item(0))
    End Function

    Protected Overrides Function CreateRule_Bulkparameterlist_Comma(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return ScriptNodeList(Of BulkParameter).Nuevo(Tokens)
    End Function

    Protected Overrides Function CreateRule_Bulkparametername_Identifier(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New BulkParameterName(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Truncateordeleteand(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' With no prefix the kind is plain BulkInsert. DELETE AND and TRUNCATE AND select the
        ' other two TipoBulkInsert members.
        Return TipoBulkInsert.BulkInsert
    End Function

    Protected Overrides Function CreateRule_Truncateordeleteand_Delete_And(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return TipoBulkInsert.DeleteAndBulkInsert
    End Function

    Protected Overrides Function CreateRule_Truncateordeleteand_Truncate_And(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return TipoBulkInsert.TruncateAndBulkInsert
    End Function

    Protected Overrides Function CreateRule_Withbulkinsertoptions_Semi(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Ending the statement with ";" means there are no options, so Nothing is returned. The
        ' WITH form returns the value inside the parentheses, at index 2, unchanged.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Withbulkinsertoptions_With_Lparen_Rparen(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(2)
    End Function

    Protected Overrides Function CreateRule_Altertableallconstraintsstm_Alter_Table_Constraint_All(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The three symbols after the first two are passed in their own order.
        Return New AlterTableConstraints(Tokens.Item(2), Tokens.Item(3), Tokens.Item(4))
    End Function

    Protected Overrides Function CreateRule_Withcheckornocheck(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' This rule gives Nothing or a keyword string, while Checkornocheck below gives a Boolean
        ' (CHECK is True, NOCHECK is False). The two encodings must not be mixed where they are
        ' consumed.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Withcheckornocheck_With_Check(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return "WITH CHECK"
    End Function

    Protected Overrides Function CreateRule_Withcheckornocheck_With_Nocheck(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return "WITH NOCHECK"
    End Function

    Protected Overrides Function CreateRule_Checkornocheck_Check(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Checkornocheck_Nocheck(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return False
    End Function

    Protected Overrides Function CreateRule_Functionbody(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Both function-body alternatives pass their first child through without wrapping it.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Functionbody2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Tablenamelist(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' This works like the bulk parameter list: a new TableNameList for one name, and
        ' ScriptNodeList(Of TableName).Nuevo for the comma form.
        Return New TableNameList(Tokens.Item(0))
    End Function

    Protected Overrides Function CreateRule_Tablenamelist_Comma(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return ScriptNodeList(Of TableName).Nuevo(Tokens)
    End Function

    Protected Overrides Function CreateRule_Onoff(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Onoff_Off(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return "OFF"
    End Function

    Protected Overrides Function CreateRule_Onoff_On(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return "ON"
    End Function

    Protected Overrides Function CreateRule_Output(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' With no keyword the flag is False. OUT and OUTPUT both return True, so later code cannot
        ' tell which spelling was used.
        Return False
    End Function

    Protected Overrides Function CreateRule_Output_Out(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Output_Output(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Literallist(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The first element is wrapped in a new ListValue. The element is found as the last token
        ' that holds a ScriptNode.
        Return New ListValue(Tokens.LastItem(Of ScriptNode)())
    End Function

    Protected Overrides Function CreateRule_Literallist_Comma(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The list built for the left part is reused and grows in place. For "1, 2, 3" the first
        ' element creates [1], and each comma reduction then appends to that same instance, giving
        ' [1, 2] and then [1, 2, 3] in source order.
        Dim last = Tokens.LastItem(Of ScriptNode)()
        Dim lst = Tokens.FirstItem(Of ListValue)()
        lst.Items.Add(last)
        Return lst
    End Function

    Protected Overrides Function CreateRule_List(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' List, List2 and List3 each return their only child unchanged.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_List2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_List3(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Thatsubquery(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The full form fills all three slots. Thatsubquery2 has no leading part, so it passes
        ' Nothing first and shifts its two symbols into slots two and three.
        Return New ThatSubQuery(Tokens.Item(0), Tokens.Item(1), Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Thatsubquery2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New ThatSubQuery(Nothing, Tokens.Item(0), Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Selectintegers_Integers_Between_And(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The bounds are the symbols at index 2 and index 4, on either side of AND, kept in that
        ' order.
        Return New SelectIntegers(Tokens.Item(2), Tokens.Item(4))
    End Function

    Protected Overrides Function CreateRule_Customselect(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Every Customselect alternative returns its single CustomSelect child, except
        ' Customselect6, which asks for a RowsValue. That alternative therefore yields a RowsValue
        ' rather than a CustomSelect.
        Return Tokens.SingleItem(Of CustomSelect)()
    End Function

    Protected Overrides Function CreateRule_Customselect2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem(Of CustomSelect)()
    End Function

    Protected Overrides Function CreateRule_Customselect3(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem(Of CustomSelect)()
    End Function

    Protected Overrides Function CreateRule_Customselect4(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem(Of CustomSelect)()
    End Function

    Protected Overrides Function CreateRule_Customselect5(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem(Of CustomSelect)()
    End Function

    Protected Overrides Function CreateRule_Customselect6(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem(Of RowsValue)()
    End Function

    Protected Overrides Function CreateRule_Customselect7(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem(Of CustomSelect)()
    End Function

    Protected Overrides Function CreateRule_Filecolumns(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The column list of a file is discarded here, because Nothing is returned whatever the
        ' tokens hold.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Selectfile_File(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' SelectFile takes symbol 2 before symbol 1, followed by symbol 3.
        Return New SelectFile(Tokens.Item(2), Tokens.Item(1), Tokens.Item(3))
    End Function

    Protected Overrides Function CreateRule_Separator(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' A missing separator clause is Nothing. When it is present, the value after the SEPARATOR
        ' keyword, at index 1, is returned.
        Return Nothing
    End Function

    Protected Overrides Function CreateRule_Separator_Separator(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(1)
    End Function

    Protected Overrides Function CreateRule_Withcolumnnames(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The optional WITH COLUMN NAMES clause becomes a flag: False when absent, True when
        ' present.
        Return False
    End Function

    Protected Overrides Function CreateRule_Withcolumnnames_With_Column_Names(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return True
    End Function

    Protected Overrides Function CreateRule_Subquery(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' All three subquery alternatives return their first child unchanged.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Subquery2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Subquery3(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_File(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Files wraps the first symbol. FilesId below wraps the symbol at index 1, the one after
        ' the FILE keyword.
        Return New Files(Tokens.Item(0))
    End Function

    Protected Overrides Function CreateRule_Fileid_File(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New FilesId(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Literal_Booleanliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The literal is YES/NO or TRUE/FALSE; BooleanValue reads YES as True, so TRUE is read as YES.
        Dim text = Tokens.GetString(0)
        ' The comparison is ordinal and ignores case, so "true" and "True" also become "YES". Any
        ' other text, such as FALSE, reaches BooleanValue unchanged.
        Return New BooleanValue(If(String.Equals(text, "TRUE", StringComparison.OrdinalIgnoreCase), "YES", text))
    End Function

    Protected Overrides Function CreateRule_Literal_Hexliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New HexValue(Tokens.GetString(0))
    End Function

    Protected Overrides Function CreateRule_Literal_File_content(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The content node wraps the symbol at index 1, after the keyword.
        Return New FileContentValue(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Literal_Integerliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The raw text goes through Convert.ToInt64, so a literal above Int64.MaxValue, such as
        ' 9223372036854775808, throws OverflowException while parsing.
        Return New IntegerValue(Convert.ToInt64(Tokens.GetString(0)))
    End Function

    Protected Overrides Function CreateRule_Negativeliteral_Minus_Integerliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The minus sign is a separate token, so the magnitude at index 1 is parsed on its own and
        ' then negated. Because of this the smallest value this rule accepts is
        ' -9223372036854775807.
        Dim v As Int64 = Convert.ToInt64(Tokens.GetString(1))
        Return New IntegerValue(0 - v)
    End Function

    Protected Overrides Function CreateRule_Negativeliteral_Minus_Realliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Dim cadena As String = Tokens.GetString(1)
        Dim v As Double = cadena.ToDouble()
        ' The value is negated, and the text gets a "-" prefix, so FloatValue keeps the spelling
        ' as written: "1.50" becomes the value -1.5 with the text "-1.50".
        Return New FloatValue(-v, "-" & cadena)
    End Function

    Protected Overrides Function CreateRule_Literal_Null(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Null, select-all and undefined literals each produce a new node on every call, with no
        ' token data.
        Return New NullValue()
    End Function

    Protected Overrides Function CreateRule_Literal_Select_all(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New SelectAllValue()
    End Function

    Protected Overrides Function CreateRule_Literal_Undefined(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New UndefinedValue()
    End Function

    Protected Overrides Function CreateRule_Literal_Realliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Dim s1 As String = Tokens.GetString(0)
        ' InvariantCulture makes "." the decimal separator whatever the machine's culture is, so
        ' "1.5" gives 1.5, and "1.5" is also kept as the text.
        Return New FloatValue(Double.Parse(s1, System.Globalization.CultureInfo.InvariantCulture), s1)
    End Function

    Protected Overrides Function CreateRule_Literal(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' A plain Literal passes its child through.
        Return Tokens.Item(0)
    End Function

    Protected Overrides Function CreateRule_Literal_Dateliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The date text is read from the token data. Only a lowercase "d" prefix is removed,
        ' because StartsWith is case-sensitive, and the rest then goes through QuitaComillas.
        Dim mc As String = Tokens.Data(Of String)()
        If mc.StartsWith("d") Then mc = mc.Substring(1)
        Return New DateValue(mc.QuitaComillas())
    End Function

    Protected Overrides Function CreateRule_Literal2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Stringvalue_Stringliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Dim dato As String = Tokens.GetString(0)
        Dim tipo As String = String.Empty
        ' A literal that does not start with an apostrophe carries a one-character prefix, which
        ' is split off into tipo. For example, "N'abc'" gives tipo "N", while "'abc'" leaves tipo
        ' empty.
        If Not dato.StartsWith("'") Then
            tipo = dato.Left(1)
            dato = dato.Substring(1)
        End If
        ' The steps run in this order: QuitaComillas, then Decode, and only then are doubled
        ' apostrophes collapsed to one.
        dato = dato.QuitaComillas()
        dato = dato.Decode()
        dato = dato.Replace("''", "'")
        ' Only the "$" prefix changes the node type, to StringInterpolationValue, and the prefix
        ' itself is not kept. Every other prefix, including the empty one, is stored in
        ' Stringtype.
        If tipo = "$" Then
            Return New StringInterpolationValue(dato)
        Else
            Return New StringValue(dato) With {.Stringtype = tipo}
        End If
    End Function

    Protected Overrides Function CreateRule_Stringvalue_Textliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Used as a string value, a text literal goes through QuitaComillas. Textliteralvalue
        ' below stores the token data in TextValue unchanged.
        Dim contenido = Tokens.FirstData(Of String)()
        Return New StringValue(contenido.QuitaComillas())
    End Function

    Protected Overrides Function CreateRule_Textliteralvalue_Textliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Dim contenido = Tokens.FirstData(Of String)()
        Return New TextValue(contenido)
    End Function

    Protected Overrides Function CreateRule_Listvalue_Lparen_Rparen(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The list between the parentheses, at index 1, is returned without a new wrapper.
        Return Tokens.Item(1)
    End Function

    Protected Overrides Function CreateRule_Emptyablelist(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Emptyablelist returns its single child. The empty alternative, Emptyablelist2, builds a
        ' new empty ListValue instead of returning Nothing.
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Emptyablelist2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New ListValue()
    End Function

    Protected Overrides Function CreateRule_Genericliteral2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Genericliteral2 and the numbered Objectliteral rules each return their single child
        ' unchanged.
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Objectliteral_Directory(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Directory and type literals wrap the symbol at index 1, after their keyword.
        Return New DirectoryLiteralValue(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Objectliteral_Object_type(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New TypeLiteralValue(Tokens.Item(1))
    End Function

    Protected Overrides Function CreateRule_Filelocation_Uri(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The URI form takes the text (Cadena) of the last StringValue among the tokens and
        ' converts it with TryToUri.
        Dim path = Tokens.LastItem(Of StringValue)().Cadena
        Return New UriLiteralValue(path.TryToUri)
    End Function

    Protected Overrides Function CreateRule_Filelocation_File(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Dim path = Tokens.LastItem(Of StringValue)()
        ' The file form keeps the StringValue itself and passes config.BaseDirectory with it.
        Return New FileLiteralValue(path, config.BaseDirectory)
    End Function

    Protected Overrides Function CreateRule_Filelocationorstring(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' An explicit file location is passed through as it is.
        Return Tokens.FirstItem(Of FileLiteralValue)()
    End Function

    Protected Overrides Function CreateRule_Filelocationorstring2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' A bare string is turned into a FileLiteralValue with the same arguments as
        ' Filelocation_File. Setting DetectedLocationType to True is the only thing that sets it
        ' apart from one built there.
        Dim path = Tokens.FirstItem(Of StringValue)()
        Return New FileLiteralValue(path, config.BaseDirectory) With {.DetectedLocationType = True}
    End Function

    Protected Overrides Function CreateRule_Objectliteral(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Objectliteral2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Objectliteral3(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Objectliteral4(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Objectliteral_Where_Lparen_Rparen(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The predicate is the symbol inside the parentheses, at index 2.
        Return New PredicateLiteralValue(Tokens.Item(2))
    End Function

    Protected Overrides Function CreateRule_Expressionliteraldefinition_Expression_Lparen_Rparen(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' The inner value at index 2 is returned as it is if it is already an Expression, and is
        ' wrapped in ExpressionUnary if it is a br. Any other node type throws
        ' NotImplementedException, so a grammar change that lets another type reach here fails
        ' while parsing.
        Dim d = Tokens.Item(Of ScriptNode)(2)
        If TypeOf d Is Expression Then
            Return d
        ElseIf TypeOf d Is br Then
            Return New ExpressionUnary(d.Cast(Of br)())
        Else
            Throw New NotImplementedException()
        End If
    End Function

    Protected Overrides Function CreateRule_Expressionliteral_Plus(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' This applies the same three-way check as the parenthesised form, but to the symbol at
        ' index 1, after the plus sign.
        Dim d = Tokens.Item(Of ScriptNode)(1)
        If TypeOf d Is Expression Then
            Return d
        ElseIf TypeOf d Is br Then
            Return New ExpressionUnary(d.Cast(Of br)())
        Else
            Throw New NotImplementedException()
        End If
    End Function

    Protected Overrides Function CreateRule_Expressiondefinition(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Expressiondefinition returns its child unchanged, while Expressiondefinition2 wraps a
        ' StatementList in ExpressionUnary, so ExpressionUnary is built from both br and
        ' StatementList values in this file.
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Expressiondefinition2(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New ExpressionUnary(Tokens.SingleItem(Of StatementList)())
    End Function

    Protected Overrides Function CreateRule_Specialvalue4(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Specialvalue4 returns its single child unchanged.
        Return Tokens.SingleItem()
    End Function

    Protected Overrides Function CreateRule_Expressionlistvalue_Expression_list_Lparen_Rparen(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        ' Both list forms produce the same ExpressionListValue. Only the index differs: 2 after
        ' the keyword and "(", or 1 after "{".
        Return New ExpressionListValue(Tokens.Item(Of ExpressionList)(2))
    End Function

    Protected Overrides Function CreateRule_Expressionlistvalue_Lbrace_Rbrace(Tokens As System.Collections.Generic.IEnumerable(Of Sydadex.Sql.GoldParser.Token), config As Config) As Object
        Return New ExpressionListValue(Tokens.Item(Of ExpressionList)(1))
    End Function

End Class
