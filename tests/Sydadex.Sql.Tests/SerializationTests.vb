' Writes values with SydadexConvert.SydadexSerialize and reads the text back with the
' SydadexDeserialize string extension, checking that the result equals the original. The cases
' cover data sources with encrypted passwords, tables, cultures, plain values and lists,
' dictionaries and expressions. They also check a data source type chosen by a Type property, an
' object written as a file header, and the throwing and Try forms of deserialization on broken
' text.
Imports System.Globalization
Imports Sydadex.Sql

''' <summary>
''' SDL: an object written with SydadexConvert (the serializer CurrentDomain registers for its
''' type) and read back through the parser's deserialization entry.
''' </summary>
Public Class SerializationTests

    <Fact>
    Public Sub SdlObject_RoundTripsWithItsPasswordEncrypted()
        ' The apostrophe in the password checks that a quote survives encryption and decryption.
        ' The backslash in the server name must be written as it is.
        Dim ds As New DatasourceSqlServer With {.Name = "ventas", .Server = "srv\SQL2019", .DatabaseName = "Ventas", .Username = "etl", .Password = "s3cr'et"}
        Dim text = SydadexConvert.SydadexSerialize(ds)
        Assert.StartsWith("[SQL SERVER CONNECTION] (", text)
        Assert.Contains("Server='srv\SQL2019'", text)
        ' The password is written as an encrypted block, and no part of the plain password appears
        ' in the text.
        Assert.Contains("Password=[ENCRYPTED TEXT] (", text)
        Assert.DoesNotContain("s3cr", text)
        ' The whole data source fits on one line.
        Assert.Single(text.Lineas)

        Dim back = text.SydadexDeserialize(Of DatasourceSqlServer)()
        Assert.Equal("ventas", back.Name)
        Assert.Equal("srv\SQL2019", back.Server)
        Assert.Equal("Ventas", back.DatabaseName)
        Assert.Equal("etl", back.Username)
        ' Deserialization decrypts the password back to its original text.
        Assert.Equal("s3cr'et", back.Password)
    End Sub

    <Fact>
    Public Sub OneLineType_GoesMultiLineForAPropertyThatAsksAndKeepsItsLists()
        Dim t As New Table With {.TableName = "Ventas", .PkColumns = {"Id"}, .OrderColumns = {}}
        t.TableColumns = {New TableColumn With {.Name = "Id"}, New TableColumn With {.Name = "Importe"}}
        Dim text = SydadexConvert.SydadexSerialize(t)
        ' TABLE is InOneLine, but TableColumns is DontSerializeInOneLine; the empty OrderColumns
        ' (DontSerializeEmpty) and the default RowsCount/IsTimeTable (DontSerializeDefaultValue) are left out.
        Assert.Equal({"[TABLE] (", vbTab & "TableName='Ventas',", vbTab & "PkColumns=('Id'),", vbTab & "TableColumns=(",
                      vbTab & vbTab & "[TABLE COLUMN] (Name='Id'),", vbTab & vbTab & "[TABLE COLUMN] (Name='Importe')", vbTab & ")", ")"}, text.Lineas)

        ' Although the text is read as ITable, the [TABLE] header chooses the concrete type Table.
        Dim back = Assert.IsType(Of Table)(text.SydadexDeserialize(Of ITable)())
        Assert.Equal("Ventas", back.TableName)
        Assert.Equal({"Id"}, back.PkColumns)
        Assert.Equal({"Id", "Importe"}, back.TableColumns.Select(Function(c) c.Name))
    End Sub

    <Fact>
    Public Sub SerializerOfT_WritesItsOwnSdlAndGivesBackTheItem()
        ' Cultures have a serializer of their own that writes just the Name.
        Dim text = SydadexConvert.SydadexSerialize(CultureInfo.GetCultureInfo("es-ES"))
        Assert.Equal("CULTURE (Name='es-ES')", text)
        Assert.Equal("es-ES", text.SydadexDeserialize(Of CultureInfo)().Name)
        ' The name invariant reads back as the shared InvariantCulture instance itself, which is
        ' checked by reference.
        Assert.Same(CultureInfo.InvariantCulture, "CULTURE (Name='invariant')".SydadexDeserialize(Of CultureInfo)())
    End Sub

    <Fact>
    Public Sub CustomSerializers_WriteValuesAndListsAsRenreVoLiterals()
        ' Booleans are written as YES or NO.
        Assert.Equal("YES", SydadexConvert.SydadexSerialize(True))
        ' Strings are quoted, with each apostrophe doubled.
        Assert.Equal("'it''s'", SydadexConvert.SydadexSerialize("it's"))
        Assert.Equal("d'2024-01-31T13:45:00'", SydadexConvert.SydadexSerialize(New Date(2024, 1, 31, 13, 45, 0)))
        ' Lists are written in parentheses, with items separated by a comma and a space.
        Assert.Equal("(1, 2, 3)", SydadexConvert.SydadexSerialize(New List(Of Integer) From {1, 2, 3}))
        ' Nothing serializes to Nothing, not to an empty string.
        Assert.Null(SydadexConvert.SydadexSerialize(Nothing))

        Assert.Equal(New List(Of Integer) From {1, 2, 3}, "(1, 2, 3)".SydadexDeserialize(Of List(Of Integer))())
        Assert.False("NO".SydadexDeserialize(Of Boolean)())
        Assert.Equal("it's", "'it''s'".SydadexDeserialize(Of String)())
    End Sub

    <Fact>
    Public Sub DictionaryAndExpressionOfValue_RoundTrip()
        Dim d = "DICTIONARY (a=1, b='x')".SydadexDeserialize(Of Dictionary)()
        ' Comparing as Object checks the boxed type as well as the value, so the 1 must come back
        ' as an Integer.
        Assert.Equal(Of Object)(1, d("a"))
        Assert.Equal(Of Object)("x", d("b"))
        ' Unlike the one-line forms above, the dictionary is written over several lines, with one
        ' tabbed entry per line.
        Assert.Equal({"DICTIONARY (", vbTab & "a=1,", vbTab & "b='x'", ")"}, SydadexConvert.SydadexSerialize(d).Lineas)

        ' An IExpression(Of T) built from a value keeps the value (and is written as it).
        Dim e = SydadexConvert.ToExpression(Of Integer)(5)
        Assert.Equal(5, e.Value)
        ' The expression is written as the plain value it was built from.
        Assert.Equal("5", SydadexConvert.SydadexSerialize(e))
    End Sub

    <Fact>
    Public Sub GenericObjectValue_BuildsTheDataSourceItsTypeNames()
        ' The Type property chooses which data source class is built.
        Dim ds = "[DATA SOURCE] (Type='SqlServer', Name='dw', Server='srv', DatabaseName='DW')".SydadexDeserialize(Of IDataSource)()
        Dim sqlServer = Assert.IsType(Of DatasourceSqlServer)(ds)
        Assert.Equal("dw", sqlServer.Name)
        Assert.Equal("srv", sqlServer.Server)
        ' The text gives no user or password, and IntegratedSecurity comes back true.
        Assert.True(sqlServer.IntegratedSecurity)
    End Sub

    <Fact>
    Public Sub FileHeader_KeepsAnObjectsPropertiesAndReadsThemBack()
        Dim f As New IO.FileInfo(IO.Path.Combine(IO.Path.GetTempPath, $"sqlb-{Guid.NewGuid:N}.config"))
        Try
            ' SaveObject writes the object's properties into the file as a header that opens with
            ' a --- line.
            f.SaveObject(New DatasourceGeneric With {.Name = "n1", .ConnectionString = "Server=x;Db=y"})
            Dim lines = IO.File.ReadAllText(f.FullName).Lineas
            Assert.Equal("---", lines.First)
            Assert.Contains("Name='n1'", lines)
            ' ReadHeaderProperty reads one property from the header, and CronoXmlHeader rebuilds
            ' the whole object.
            Assert.Equal("n1", f.ReadHeaderProperty(Of String)("Name"))
            Dim back = f.CronoXmlHeader(Of DatasourceGeneric)()
            Assert.Equal("Server=x;Db=y", back.ConnectionString)
        Finally
            f.Delete()
        End Try
    End Sub

    <Fact>
    Public Sub UnreadableText_FailsAndTheTryFormGivesNothing()
        ' The text has no closing parenthesis. The plain form throws, while the Try form returns
        ' Nothing.
        Assert.ThrowsAny(Of Exception)(Function() "[SQL SERVER CONNECTION] (".SydadexDeserialize(Of DatasourceSqlServer)())
        Assert.Null("[SQL SERVER CONNECTION] (".TrySydadexDeserialize(Of DatasourceSqlServer)())
    End Sub

End Class
