Imports Sydadex.Sql

''' <summary>
''' Order by column a column.
''' </summary>
<SDL("COLUMN ORDER", SerializationModes.IgnoreSecrets)>
Public Interface IColumnOrder

    ''' <summary>
    ''' The column is referenced by name, so renaming a column leaves this entry pointing at the
    ''' old name.
    ''' </summary>
    Property ColumnName As String

    Property OrderMode As OrderMode

End Interface
