''' Nodes of the database explorer (PanelDataSource's table list, the ETL editor's database tree): a database, its tables
''' (by schema) and routines, and under a table its columns, foreign keys, constraints and indexes. Each node reads its
''' children from the DbInfo / TableInfo it shows when it is expanded; the ETL editor derives its nodes from these and
''' replaces the commands and child constructors.

''' <summary>A database: the tables folder and the routines folder.</summary>
Public Class NodeDatabase
    Inherits Nodo

    Public Sub New(info As DbInfo)
        DatabaseInfo = info
        Texto = info?.Name
        Icono = Recursos.BitmapImage("/Resources/img/16x16/data.png")
        ObtenedorHijos = Function() New Nodo() {New NodeDatabaseTables(info), New NodeDatabaseRoutinesFolder(info)}
        ConstructorNodos = Function(n) DirectCast(n, Nodo)
    End Sub

    Public ReadOnly Property DatabaseInfo As DbInfo
End Class

''' <summary>The tables of a database, grouped by schema when it has schemas.</summary>
Public Class NodeDatabaseTables
    Inherits NodoCarpeta

    Public Sub New(info As DbInfo)
        DatabaseInfo = info
        Texto = Literals.Tables
        ObtenedorHijos = Function() If(info.Schemas.EmptyIfNull.Any, CType(info.Schemas, IEnumerable), info.Tables)
        ConstructorNodos = Function(o) If(TypeOf o Is SchemaInfo, CType(New NodeDatabaseSchema(DirectCast(o, SchemaInfo)), Nodo), New NodeDatabaseTable(DirectCast(o, TableInfo)))
    End Sub

    Public ReadOnly Property DatabaseInfo As DbInfo
End Class

''' <summary>A schema and its tables.</summary>
Public Class NodeDatabaseSchema
    Inherits NodoCarpeta

    Public Sub New(schema As SchemaInfo)
        Me.Schema = schema
        Texto = schema?.Name
        ObtenedorHijos = Function() schema.Tables
        ConstructorNodos = Function(t) New NodeDatabaseTable(DirectCast(t, TableInfo))
    End Sub

    Public ReadOnly Property Schema As SchemaInfo
End Class

''' <summary>A table or view: its columns, foreign keys, constraints and indexes.</summary>
Public Class NodeDatabaseTable
    Inherits Nodo

    Public Sub New(table As TableInfo)
        Me.Table = table
        Texto = table?.FullTableName
        ObtenedorHijos = Function() New Nodo() {New NodeDatabaseFieldsFolder(table), New NodeDatabaseForeignKeysFolder(table),
                                                New NodeDatabaseConstraintsFolder(table), New NodeDatabaseIndexesFolder(table)}
        ConstructorNodos = Function(n) DirectCast(n, Nodo)
        RefreshIcon()
    End Sub

    Public ReadOnly Property Table As TableInfo

    ''' <summary>Table and view icons differ.</summary>
    Public Sub RefreshIcon()
        Icono = Recursos.BitmapImage(If(Table IsNot Nothing AndAlso Table.IsView, "/Resources/img/16x16/icon_databaseview.gif", "/Resources/img/16x16/table_sql.png"))
    End Sub
End Class

''' <summary>The routines (procedures and functions) of a database.</summary>
Public Class NodeDatabaseRoutinesFolder
    Inherits NodoCarpeta

    Public Sub New(info As DbInfo)
        DatabaseInfo = info
        Texto = Literals.Procedures
        ObtenedorHijos = Function() info.Routines
        ConstructorNodos = Function(r) New NodeDatabaseRoutine(DirectCast(r, RoutineInfo))
    End Sub

    Public ReadOnly Property DatabaseInfo As DbInfo
End Class

''' <summary>A procedure or function.</summary>
Public Class NodeDatabaseRoutine
    Inherits Nodo

    Public Sub New(routine As RoutineInfo)
        Me.Routine = routine
        Texto = routine?.FullName
        Icono = Recursos.BitmapImage("/Resources/img/16x16/gear.png")
        ObtenedorHijos = Nothing
    End Sub

    Public ReadOnly Property Routine As RoutineInfo
End Class

''' <summary>The columns of a table.</summary>
Public Class NodeDatabaseFieldsFolder
    Inherits NodoCarpeta

    Public Sub New(table As TableInfo)
        Me.Table = table
        Texto = Literals.Columns
        ObtenedorHijos = Function() table.GetColumns()
        ConstructorNodos = Function(c) New NodeDbFieldBase(DirectCast(c, ColumnInfo))
    End Sub

    Public ReadOnly Property Table As TableInfo
End Class

''' <summary>A column.</summary>
Public Class NodeDbFieldBase
    Inherits Nodo

    Public Sub New(field As ColumnInfo)
        Me.Field = field
        Texto = field?.Name
        Icono = Recursos.BitmapImage("/Resources/img/16x16/icon_databasecolumn.gif")
        ObtenedorHijos = Nothing
    End Sub

    Public ReadOnly Property Field As ColumnInfo
End Class

''' <summary>The foreign keys of a table.</summary>
Public Class NodeDatabaseForeignKeysFolder
    Inherits NodoCarpeta

    Public Sub New(table As TableInfo)
        Me.Table = table
        Texto = Literals.ForeignKeys
        ObtenedorHijos = Function() table.GetForeignKeys().Select(Function(fk) New ForeignKey(fk)).ToList
        ConstructorNodos = Function(fk) New NodeForeignKey(DirectCast(fk, ForeignKey), table)
    End Sub

    Public ReadOnly Property Table As TableInfo
End Class

''' <summary>A foreign key of a table.</summary>
Public Class NodeForeignKey
    Inherits Nodo

    Public Sub New(fk As ForeignKey, table As TableInfo)
        ForeignKey = fk
        Me.Table = table
        Texto = fk?.ToString
        Icono = Recursos.BitmapImage("/Resources/img/16x16/branch.png")
        ObtenedorHijos = Nothing
        Comandos = Enumerable.Empty(Of Comando)
    End Sub

    Public ReadOnly Property ForeignKey As ForeignKey
    Public ReadOnly Property Table As TableInfo
End Class

''' <summary>The constraints of a table.</summary>
Public Class NodeDatabaseConstraintsFolder
    Inherits NodoCarpeta

    Public Sub New(table As TableInfo)
        Me.Table = table
        Texto = Literals.Restrictions
        ObtenedorHijos = Function() table.GetConstraints()
        ConstructorNodos = Function(c) New NodeDatabaseTableConstraint(DirectCast(c, ConstraintInfo))
    End Sub

    Public ReadOnly Property Table As TableInfo
End Class

''' <summary>A constraint of a table.</summary>
Public Class NodeDatabaseTableConstraint
    Inherits Nodo

    Public Sub New(constraint As ConstraintInfo)
        Me.Constraint = constraint
        Texto = constraint?.Name
        ObtenedorHijos = Nothing
    End Sub

    Public ReadOnly Property Constraint As ConstraintInfo
End Class

''' <summary>The indexes of a table.</summary>
Public Class NodeDatabaseIndexesFolder
    Inherits NodoCarpeta

    Public Sub New(table As TableInfo)
        Me.Table = table
        Texto = Literals.Indexes
        ObtenedorHijos = Function() table.GetIndexes()
        ConstructorNodos = Function(i) New NodeTableIndex(DirectCast(i, IndexInfo))
    End Sub

    Public ReadOnly Property Table As TableInfo
End Class

''' <summary>An index of a table; its description (columns, primary, unique) is shown by DescriptionCommand.</summary>
Public Class NodeTableIndex
    Inherits Nodo

    Public Sub New(index As IndexInfo)
        Me.Index = index
        Texto = index?.Name
        ObtenedorHijos = Nothing
        DescriptionCommand = New Comando(Literals.Description, Sub() Paneles.PanelTexto.Show(index.Name, Describe(index)))
        Comandos = {DescriptionCommand}
    End Sub

    Public ReadOnly Property Index As IndexInfo
    Protected ReadOnly DescriptionCommand As Comando

    Private Shared Function Describe(index As IndexInfo) As String
        Return index.SqlDescription
    End Function
End Class
