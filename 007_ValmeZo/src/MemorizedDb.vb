' Snapshots a database's metadata into hash sets once, then lets each table resolve its own
' details against this snapshot.
Imports Sydadex.Sql

''' <summary>
''' Para uso en herramientas de línea de comando. Objeto memorizado de objetos de DB
''' </summary>
Public Class MemorizedDb

  ''' <summary>
  ''' Tablas 
  ''' </summary>
  Public ReadOnly Property Tables As HashSet(Of TableInfo)

  Public ReadOnly Property AllColumns As HashSet(Of ColumnInfo)

  Public ReadOnly Property AllIndexes As HashSet(Of IndexInfo)

  Public ReadOnly Property AllForeignKeys As HashSet(Of ForeignKeyInfo)

  Public ReadOnly Property AllConstraints As HashSet(Of ConstraintInfo)

  Sub New(dbInfo As DbInfo)

    _Tables = dbInfo.Tables.ToHashSet

    ' If reading the columns fails, the set is left empty instead of the constructor failing.
    _AllColumns = [Try](Of IEnumerable(Of ColumnInfo))(Function() dbInfo.AllColumns, Nothing).EmptyIfNull.ToHashSet

    _AllIndexes = dbInfo.AllIndexes.ToHashSet

    _AllForeignKeys = dbInfo.AllForeignKeys.ToHashSet

    _AllConstraints = dbInfo.AllConstraints.ToHashSet

    ' Runs last so that every set is filled before the tables look things up in this object.
    Tables.ForEach(Sub(t) t.Load(Me))

  End Sub

  Public Function FindTable(table As IIdentifier) As TableInfo
    ' Returns Nothing when no table name is equivalent.
    Return Tables.FirstOrDefault(Function(t) t.Identifier.IsTableNameEquivalent(table))
  End Function

End Class
