' Supplies DuckDB.NET objects to the data-provider layer. Bulk copy writes reader rows through
' DuckDB's appender instead of INSERT statements. AppendValue bridges the reader's untyped values
' to the appender's typed overloads. The placeholder and name overrides make parameters positional
' ($1, $2, and so on).
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Data.Common
Imports DuckDB.NET.Data
Imports DuckDB.NET.Native

<MarkAttribute(DataProviderType.DuckDB)>
Public Class DataProviderDuckDb : Inherits DataProvider

    Public Sub New(ds As IDataSource)
        MyBase.New(ds)
    End Sub

    ''' <summary>
    ''' The connection is created without a connection string. Failures are handed to
    ''' ExcepcionSilenciosa, and the method returns Nothing instead of throwing.
    ''' </summary>
    Public Overrides Function NewConnection() As DbConnection
        Try
            Return New DuckDBConnection()
        Catch ex As Exception
            ex.ExcepcionSilenciosa
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The log is ignored; DuckDB connections get no message handler here.
    ''' </summary>
    Public Overrides Function NewConnection(log As System.Text.StringBuilder) As DbConnection
        Return CType(NewConnection(), DuckDBConnection)
    End Function

    Public Overrides Function NewCommand() As DbCommand
        Return New DuckDBCommand()
    End Function

    Public Overrides Function NewDataAdapter() As DbDataAdapter
        Return New DuckDBDataAdapter()
    End Function

    Public Overrides Function NewDbParameter() As DbParameter
        Return New DuckDBParameter()
    End Function

    Public Overrides Function ExecuteBulkCopy(reader As IDataReader,
                                              targetTable As Sql.IIdentifier,
                                              timeout As Integer, engine As EngineContext) As Long

        ' The cast requires OpenConnection to return a DuckDBConnection. The connection is
        ' disposed when the copy ends.
        Using cn = CType(OpenConnection, DuckDBConnection)
            Dim totalRows As Long = 0L
            ' The appender writes straight into the existing table named by schema and name. Cells
            ' are appended by position, not by reader column name, so the reader's column order
            ' must match the table's.
            Using appender = cn.CreateAppender(targetTable.Schema, targetTable.Name)
                While reader.Read()
                    Dim row As IDuckDBAppenderRow = appender.CreateRow()
                    For i = 0 To reader.FieldCount - 1
                        If reader.IsDBNull(i) Then
                            row.AppendNullValue()
                        Else
                            AppendValue(row, reader.GetValue(i))
                        End If
                    Next
                    row.EndRow()
                    totalRows += 1
                    ' Progress is reported only when an engine is given; for example, 250000 rows
                    ' report at 100000 and 200000, then the final total is reported after the
                    ' loop.
                    If totalRows Mod 100000 = 0 AndAlso engine IsNot Nothing Then engine.WriteText(String.Format(Language.Literals.ParameterRowsProcessed, totalRows))
                End While
                ' Close flushes the appended rows into the table before the appender is disposed.
                appender.Close()
            End Using
            If engine IsNot Nothing Then engine.WriteText(String.Format(Language.Literals.ParameterRowsProcessed, totalRows))
            Return totalRows
        End Using
    End Function

    ''' <summary>
    ''' The appender's overloads are typed, so the boxed value is dispatched on its runtime type to
    ''' the matching overload. The first case that matches wins.
    ''' </summary>
    Private Shared Sub AppendValue(row As IDuckDBAppenderRow, value As Object)
        Select Case True
            Case TypeOf value Is String
                row.AppendValue(DirectCast(value, String))
            Case TypeOf value Is Integer
                row.AppendValue(DirectCast(value, Integer))
            Case TypeOf value Is Long
                row.AppendValue(DirectCast(value, Long))
            Case TypeOf value Is Short
                row.AppendValue(DirectCast(value, Short))
            Case TypeOf value Is Byte
                row.AppendValue(DirectCast(value, Byte))
            Case TypeOf value Is SByte
                row.AppendValue(DirectCast(value, SByte))
            Case TypeOf value Is UShort
                row.AppendValue(DirectCast(value, UShort))
            Case TypeOf value Is UInteger
                row.AppendValue(DirectCast(value, UInteger))
            Case TypeOf value Is ULong
                row.AppendValue(DirectCast(value, ULong))
            Case TypeOf value Is Decimal
                row.AppendValue(DirectCast(value, Decimal))
            Case TypeOf value Is Double
                row.AppendValue(DirectCast(value, Double))
            Case TypeOf value Is Single
                row.AppendValue(DirectCast(value, Single))
            Case TypeOf value Is Boolean
                row.AppendValue(DirectCast(value, Boolean))
            Case TypeOf value Is DateTime
                row.AppendValue(DirectCast(value, DateTime))
            Case TypeOf value Is DateTimeOffset
                row.AppendValue(DirectCast(value, DateTimeOffset))
            ' DateOnly and TimeOnly pass through their nullable forms to convert to DuckDB's own
            ' date and time types, which the appender accepts.
            Case TypeOf value Is DateOnly
                row.AppendValue(CType(CType(value, DateOnly?), DuckDBDateOnly?))
            Case TypeOf value Is TimeOnly
                row.AppendValue(CType(CType(value, TimeOnly?), DuckDBTimeOnly?))
            Case TypeOf value Is TimeSpan
                row.AppendValue(DirectCast(value, TimeSpan))
            Case TypeOf value Is Guid
                row.AppendValue(DirectCast(value, Guid))
            Case TypeOf value Is System.Numerics.BigInteger
                row.AppendValue(DirectCast(value, System.Numerics.BigInteger))
            Case TypeOf value Is Byte()
                row.AppendValue(DirectCast(value, Byte()))
            ' A Char is written as a one-character string.
            Case TypeOf value Is Char
                row.AppendValue(value.ToString())
            ' Any other type aborts the whole copy with a NotSupportedException that names DuckDB
            ' and the type.
            Case Else
                Throw New NotSupportedException(String.Format(Language.Literals.UnsupportedDotNetTypeInBulkToParameterColonParameter, "DuckDB", value.GetType().FullName))
        End Select
    End Sub

    ''' <summary>
    ''' Only the count of names matters: three columns give $1, $2 and $3.
    ''' </summary>
    Public Overrides Function ParamPlaceHolders(columnNames As IEnumerable(Of String)) As IEnumerable(Of String)
        Return Enumerable.Range(1, columnNames.Count).Select(Function(i) $"${i}")
    End Function

    ''' <summary>
    ''' Takes the base names and strips every leading $, so the names line up with the positional
    ''' placeholders without the sigil.
    ''' </summary>
    Public Overrides Function ParamNames(columnNames As IEnumerable(Of String)) As IEnumerable(Of String)
        Return MyBase.ParamNames(columnNames).Select(Function(p) p.TrimStart("$"c))
    End Function

    ''' <summary>
    ''' An empty subclass of the abstract DbDataAdapter, so that NewDataAdapter has a concrete
    ''' instance to return; it adds no behaviour.
    ''' </summary>
    Private Class DuckDBDataAdapter : Inherits DbDataAdapter
    End Class

End Class
