Imports System.Runtime.CompilerServices

Partial Public Interface IAtomicQuery
    ''' <summary>The name of the atomic query (the table it is materialized into).</summary>
    ReadOnly Property Name As String
End Interface

Partial Friend Class AtomicQuery
    Private ReadOnly Property IAtomicQuery_Name As String Implements IAtomicQuery.Name
        Get
            Return Name
        End Get
    End Property
End Class

Partial Public Interface IParseOptions
    ''' <summary>Only the schema of the results is asked for, not their rows.</summary>
    Property SchemaOnly As Boolean
    ''' <summary>A query may add columns of finer grain than the ones asked for (ValmeZo's dashboards).</summary>
    Property AllowGrainExpansion As Boolean
End Interface

Partial Public Class ParseOptions
    Public Property SchemaOnly As Boolean Implements IParseOptions.SchemaOnly
    Public Property AllowGrainExpansion As Boolean Implements IParseOptions.AllowGrainExpansion
End Class

Public Module ExtensionesDeITableForValmeZo

    ''' <summary>The names of the table's columns.</summary>
    <Extension> Public Function ColumnNames(table As ITable) As IEnumerable(Of String)
        Return table.TableColumns.EmptyIfNull.Select(Function(c) c.Name).ToList
    End Function

    ''' <summary>The table is a subquery (it has a query of its own rather than a table name).</summary>
    <Extension> Public Function IsSubquery(table As ITable) As Boolean
        Return table?.Subquery IsNot Nothing
    End Function

End Module
