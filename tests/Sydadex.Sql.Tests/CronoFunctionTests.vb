' Calls functions exposed to SQL through the CronoFunction attribute, found by reflection from
' their SQL names, and checks the CSV readers, the row id counter and the geometric aggregates. An
' error thrown inside a function arrives wrapped in TargetInvocationException by Invoke.
Imports System.IO
Imports System.Reflection
Imports Sydadex.Sql

Public Class CronoFunctionTests

    ''' <summary>The .NET method registered under a SQL name through its CronoFunction attribute.</summary>
    Private Shared Function SqlFunction(sqlName As String) As MethodInfo
        ' Scans every public static method of the attribute's assembly; Single fails the test if
        ' no method or several carry the name.
        Return GetType(CronoFunction).Assembly.GetTypes.
            SelectMany(Function(t) t.GetMethods(BindingFlags.Public Or BindingFlags.Static)).
            Single(Function(m) m.GetCustomAttribute(Of CronoFunction)?.SqlName = sqlName)
    End Function

    <Fact>
    Public Sub Csv_ReadsTheTextAsANamedTable()
        Dim table = CType(SqlFunction("CSV").Invoke(Nothing, {"precios", "producto;precio" & vbLf & "pan;1,20" & vbLf & "leche;0,95"}), DataTable)
        Assert.Equal("precios", table.TableName)
        Assert.Equal("producto,precio", String.Join(",", table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        Assert.Equal("0,95", CStr(table.Rows(1)("precio")))
        ' A blank table name makes the function throw.
        Assert.Throws(Of TargetInvocationException)(Function() SqlFunction("CSV").Invoke(Nothing, {" ", "a,b"}))
    End Sub

    <Fact>
    Public Sub LoadCsvDirectory_ReadsEveryCsvFileOfTheDirectory()
        Dim dir = Directory.CreateTempSubdirectory("sqlc-csv")
        Try
            File.WriteAllText(Path.Combine(dir.FullName, "b.csv"), "id,name" & vbLf & "1,""Smith, J.""" & vbLf)
            File.WriteAllText(Path.Combine(dir.FullName, "a.csv"), "x" & vbLf & "1" & vbLf & "2" & vbLf)
            File.WriteAllText(Path.Combine(dir.FullName, "notes.txt"), "not a table")
            Dim tables = CType(SqlFunction("LOAD_CSV_DIRECTORY").Invoke(Nothing, {dir.FullName}), List(Of DataTable))
            ' Only .csv files are read, and the tables come back ordered by name rather than by
            ' write order.
            Assert.Equal("a,b", String.Join(",", tables.Select(Function(t) t.TableName)))
            Assert.Equal(2, tables(0).Rows.Count)
            ' A quoted field keeps its comma instead of splitting the column.
            Assert.Equal("Smith, J.", CStr(tables(1).Rows(0)("name")))
        Finally
            dir.Delete(True)
        End Try
    End Sub

    <Fact>
    Public Sub Rowid_StepsByThree()
        Dim rowid = SqlFunction("ROWID")
        Dim first = CInt(rowid.Invoke(Nothing, Nothing))
        Assert.Equal(first + 3, CInt(rowid.Invoke(Nothing, Nothing)))
    End Sub

    <Fact>
    Public Sub GeometricAggregates_ComputeOverTheValues()
        ' Mixed integer, double and long inputs: the cube root of 1·4·16 = 64 is 4.
        Assert.Equal(4.0, CDbl(SqlFunction("GMEAN").Invoke(Nothing, {New Object() {1, 4.0, 16L}})), 10)
        Assert.Equal(Math.E, CDbl(SqlFunction("GSTDEV").Invoke(Nothing, {New Object() {1.0, Math.Exp(2)}})), 10)
    End Sub

End Class
