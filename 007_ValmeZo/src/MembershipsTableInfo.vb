' Describes a table linking groups to users and builds its schema-qualified identifier once, at
' construction.
Imports Sydadex.Sql

Public Class MembershipsTableInfo
  Inherits ItemInfo

  Public Property SchemaName As String
  Public Property TableName As String

  Public Property GroupIdColumn As String
  Public Property UserIdColumn As String

  Public ReadOnly Property TableId As IIdentifier

  Public Sub New(row As DataRow)

    MyBase.New(row)

    _TableId = $"{SchemaName.EncorchetaSiToca}.{TableName.EncorchetaSiToca}".ToIdentifier

  End Sub

End Class
