' Writes start and end audit records for engine actions into a configurable log table, using the
' column names held in the properties. LogStart inserts a row and stores the generated identity on
' the action. LogEnd later updates that same row by that identity, so LogStart must run first for
' an end record to be written.
Imports Sydadex.Sql

Public Class LogTableInfo
  Inherits ItemInfo

  Public Property SchemaName As String
  Public Property TableName As String
  Public Property AuditIdColumn As String
  Public Property AuditParentIdColumn As String
  Public Property AuditRootIdColumn As String
  Public Property AuditStartDateColumn As String
  Public Property AuditEndDateColumn As String
  Public Property AuditDescriptionColumn As String
  Public Property AuditRowsCountColumn As String
  Public Property AuditMessageErrorColumn As String
  Public Property AuditUserColumn As String
  Public Property AuditSpidColumn As String

  Private ReadOnly AuditTable As IIdentifier

  Private ReadOnly Connection As IDataSource

  Sub New(row As DataRow, ds As IDataSource)

    MyBase.New(row)

    Connection = ds

    ' Needs SchemaName and TableName to already hold values once the base constructor has run; the
    ' target table is fixed here and is not rebuilt if they change later.
    AuditTable = $"{SchemaName.EncorchetaSiToca}.{TableName.EncorchetaSiToca}".ToIdentifier

  End Sub

  Sub LogStart(action As EngineAction)

    Dim insert As New InsertBuilder(AuditTable)

    insert.AddColumn(AuditStartDateColumn, Date.Now)

    insert.AddColumn(AuditDescriptionColumn, action.ShortDescription)

    'El nuevo esquema del parent para logging es IEnumerable(Of EngineAction) , no EngineAction

    Dim parents = action.LoggedAncestors.ToList

    ' The first ancestor is used as the direct parent and the last as the root, so the sequence
    ' must run from nearest to outermost. For example, ancestors with ids 12 then 5 give parent 12
    ' and root 5. Every ancestor must already have a log id.
    If Not parents.IsEmpty Then

      insert.AddColumn(AuditParentIdColumn, parents.First.DbLogId.Value)

      insert.AddColumn(AuditRootIdColumn, parents.Last.DbLogId.Value)

    End If

    Dim newId = insert.ExecuteAndRetriveIdentity(Connection)

    action.DbLogId = newId

    ' A top-level action is its own root. Its id only exists after the insert, so a second
    ' statement writes it.
    If parents.IsEmpty Then

      Dim update As New UpdateBuilder(AuditTable)

      update.AddKeyColumn(AuditIdColumn, newId)

      update.AddColumn(AuditRootIdColumn, newId)

      update.ExecuteNonQuery(Connection)

    End If

  End Sub

  Sub LogEnd(action As EngineAction, Optional ex As Exception = Nothing)

    ' Actions never passed through LogStart have no id and are skipped.
    If Not action.DbLogId Is Nothing Then

      Dim update As New UpdateBuilder(AuditTable)

      update.AddKeyColumn(AuditIdColumn, action.DbLogId.Value)

      update.AddColumn(AuditEndDateColumn, Date.Now)

      If action.RowCount IsNot Nothing Then
        update.AddColumn(AuditRowsCountColumn, action.RowCount)
      End If

      If action.ExceptionMessage IsNot Nothing Then
        update.AddColumn(AuditMessageErrorColumn, String.Format("ERROR: {0}", action.ExceptionMessage).NoTranslate)
      End If

      update.ExecuteNonQuery(Connection)

    End If

  End Sub


End Class
