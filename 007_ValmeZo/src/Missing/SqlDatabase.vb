Imports Sydadex.Sql

''' <summary>
''' A database described by typed table objects (one SqlTable per table, one SqlColumn(Of T) per
''' column), as CatalogDatabase declares the Norteren tables.
''' </summary>
Public MustInherit Class SqlDatabase

    Protected Sub New()
    End Sub

    Protected Sub New(connection As IDataSource)
        Me.Connection = connection
    End Sub

    Public Property Connection As IDataSource

End Class

''' <summary>
''' A table of a SqlDatabase; its name is the Description attribute of the class (schema.table).
''' </summary>
Public MustInherit Class SqlTable

    Protected Sub New(db As SqlDatabase)
        Me.Database = db
    End Sub

    Public ReadOnly Property Database As SqlDatabase

End Class

''' <summary>
''' A column of a SqlTable holding values of type T, by its name in the database.
''' </summary>
Public Class SqlColumn(Of T)

    Public Sub New(name As String)
        Me.Name = name
    End Sub

    Public ReadOnly Property Name As String

End Class
