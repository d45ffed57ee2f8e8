''' <summary>
''' Produces one DROP INDEX statement for an index on a given table. In SQL mode the whole text,
''' guard included, comes from TableName.DropIndexCode. Otherwise it is formatted here: if the names
''' render as ix_a and t, IfExists gives DROP INDEX IF EXISTS ix_a ON t, and without it the result
''' is DROP INDEX ix_a ON t.
''' </summary>
Class DropIndexStm
    Inherits SqlStm
    Private ReadOnly IndexName As IndexName
    Private ReadOnly TableName As TableName
    Private ReadOnly IfExists As Boolean


    Sub New(name As IndexName, table As TableName, modifier As CreateModifiers)
        MyBase.New(InstructionType.DropIndex)
        Me.IndexName = name
        Me.TableName = table
        Me.IfExists = (modifier = CreateModifiers.IfExists)
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim idxName As SqlString = Me.IndexName.Code(config)
        Dim tblName As SqlString = Me.TableName.Code(config)

        Dim sql As SqlString
        If config.IsSql Then
            sql = Me.TableName.DropIndexCode(idxName, Me.IfExists, config)
        Else
            If Me.IfExists Then
                sql = String.Format("DROP INDEX IF EXISTS {0} ON {1}", idxName, tblName)
            Else
                sql = String.Format("DROP INDEX {0} ON {1}", idxName, tblName)
            End If
        End If
        Return sql
    End Function
End Class
