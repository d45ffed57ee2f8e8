Imports Sydadex.Sql

''' <summary>
''' Builds an INSERT on one table, column by column. The values go as variables of the engine
''' context the statement runs with (@p0, @p1 ...), never written into the text.
''' </summary>
Public Class InsertBuilder

    Protected ReadOnly Table As IIdentifier
    Protected ReadOnly Columns As New List(Of String)
    Protected ReadOnly Values As New List(Of Object)

    Public Sub New(table As IIdentifier)
        Me.Table = table
    End Sub

    ''' <summary>
    ''' An INSERT of every property of the row into the row's table.
    ''' </summary>
    Public Sub New(row As ITableRow)
        Me.New(row.GetTableIdentifier)
        For Each prop In row.GetType.GetAllProperties
            AddColumn(prop.Name, prop.GetValue(row))
        Next
    End Sub

    Public Sub AddColumn(name As String, value As Object)
        Columns.Add(name)
        Values.Add(value)
    End Sub

    Protected Shared Function ParameterName(index As Integer) As String
        Return $"p{index}"
    End Function

    Public Overridable ReadOnly Property RenreVo As String
        Get
            Dim names = Columns.Select(Function(c) c.EncorchetaSiToca)
            Dim parameters = Columns.Select(Function(c, i) $"@{ParameterName(i)}")
            Return $"INSERT INTO {Table.FullName} ({names.JoinComma}) VALUES ({parameters.JoinComma})"
        End Get
    End Property

    ''' <summary>
    ''' A context on the data source that holds the values as variables.
    ''' </summary>
    Protected Function Engine(ds As IDataSource) As EngineContext
        Dim result As New EngineContext With {.Connection = ds}
        For i = 0 To Values.Count - 1
            result.AddVariable(ParameterName(i), Values(i))
        Next
        Return result
    End Function

    Public Function ExecuteNonQuery(ds As IDataSource) As Integer?
        Return ds.ExecuteNonQuery(RenreVo, Engine(ds))
    End Function

    ''' <summary>
    ''' Runs the INSERT and returns the identity it generated (SCOPE_IDENTITY of the same batch).
    ''' </summary>
    Public Function ExecuteAndRetriveIdentity(ds As IDataSource) As Long
        Dim action As New QueryExecutionAction(ds, {RenreVo, "SELECT SCOPE_IDENTITY();"}.JoinLines)
        Return CLng(action.ExecuteQuery(Engine(ds)).FirstCellOrDefault)
    End Function

End Class

''' <summary>
''' Builds an UPDATE of the rows whose key columns hold the given values; like InsertBuilder, all the
''' values go as variables.
''' </summary>
Public Class UpdateBuilder
    Inherits InsertBuilder

    Private ReadOnly KeyColumns As New List(Of Integer)

    Public Sub New(table As IIdentifier)
        MyBase.New(table)
    End Sub

    Public Sub AddKeyColumn(name As String, value As Object)
        KeyColumns.Add(Columns.Count)
        AddColumn(name, value)
    End Sub

    Public Overrides ReadOnly Property RenreVo As String
        Get
            Dim sets = Columns.Select(Function(c, i) New With {c, i}).Where(Function(x) Not KeyColumns.Contains(x.i)).
                Select(Function(x) $"{x.c.EncorchetaSiToca} = @{ParameterName(x.i)}")
            Dim keys = KeyColumns.Select(Function(i) $"{Columns(i).EncorchetaSiToca} = @{ParameterName(i)}")
            Return $"UPDATE {Table.FullName} SET {sets.JoinComma} WHERE {keys.JoinAND}"
        End Get
    End Property

End Class
