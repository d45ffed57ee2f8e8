Imports Sydadex.Sql

' IndexInfo is the index its callers (the ETL engine's DropTableIndexesAction, the ETL editor's drop panels) list
' from TableInfo.GetIndexes: the names they read, and its drop as a TableIndex's (a primary key through its constraint).
Partial Public Class IndexInfo

    Public ReadOnly Property Name As String
        Get
            Return IndexName
        End Get
    End Property

    Public ReadOnly Property IsPrimary As Boolean
        Get
            Return IsPrimaryKey
        End Get
    End Property

    Public Function DropAction(table As IIdentifier) As EngineAction
        Return New TableIndex With {.Name = IndexName, .IsPrimary = IsPrimaryKey, .IsUnique = IsUnique, .HasConstraint = IsPrimaryKey}.DropAction(table)
    End Function

End Class
