Imports Sydadex.Sql

''' <summary>
''' An index of a table (a catalog table's Indexes, a database table's indexes): its name, its
''' columns, and whether it is the primary key, unique, or backed by a constraint.
''' </summary>
Public Class TableIndex
    Public Property Name As String
    Public Property Columns As IEnumerable(Of String) = {}
    Public Property IsPrimary As Boolean
    Public Property IsUnique As Boolean
    Public Property HasConstraint As Boolean

    Public ReadOnly Property ColumnsCount As Integer
        Get
            Return Columns.EmptyIfNull.Count
        End Get
    End Property

    ''' <summary>
    ''' The first (for a single-column index, the only) column.
    ''' </summary>
    Public ReadOnly Property Column As String
        Get
            Return Columns.EmptyIfNull.FirstOrDefault
        End Get
    End Property
End Class

''' <summary>
''' Deploy step that creates an index of a catalog table.
''' </summary>
Public Class DeployCatalogTableIndex
    Inherits DeployCatalogStepAction

    Private ReadOnly Table As CommonTable
    Private ReadOnly Index As TableIndex

    Public Sub New(table As CommonTable, index As TableIndex)
        Me.Table = table
        Me.Index = index
    End Sub

    Public Overrides Function RenreVoCode() As String
        Dim name = If(Index.Name.IsNullOrEmpty, "", Index.Name.EncorchetaSiToca & " ")
        Return String.Format("CREATE {0}INDEX IF NOT EXISTS {1}ON {2}({3})", If(Index.IsUnique, "UNIQUE ", ""), name, Table.TableName,
                             String.Join(", ", Index.Columns.EmptyIfNull.Select(Function(c) c.EncorchetaSiToca)))
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("INDEX {0}", Index.Name)
    End Function
End Class

''' <summary>
''' Drops an index of a table.
''' </summary>
Public Class DropTableIndexAction
    Inherits EngineAction

    Protected ReadOnly Table As IIdentifier
    Protected ReadOnly Index As TableIndex

    Public Sub New(table As IIdentifier, index As TableIndex)
        Me.Table = table
        Me.Index = index
    End Sub

    Public Overridable Function CreateSentence() As String
        Dim schema = Table.Schema
        Return String.Format("DROP INDEX {0}", If(schema.IsNullOrEmpty, Index.Name.EncorchetaSiToca, $"{schema.EncorchetaSiToca}.{Index.Name.EncorchetaSiToca}"))
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        Me.ExecuteNonQuery(Me.CreateSentence, engine)
    End Sub

    Public Overrides Function ToString() As String
        Return CreateSentence()
    End Function
End Class

''' <summary>
''' Drops the constraint (primary key, unique) that backs an index.
''' </summary>
Public Class DropTableConstraintAction
    Inherits DropTableIndexAction

    Public Sub New(table As IIdentifier, index As TableIndex)
        MyBase.New(table, index)
    End Sub

    Public Overrides Function CreateSentence() As String
        Return String.Format("ALTER TABLE {0} DROP CONSTRAINT {1}", Table.FullName, Index.Name.EncorchetaSiToca)
    End Function
End Class
