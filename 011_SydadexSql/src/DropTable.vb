' Builds the DROP TABLE statement for one table, choosing by dialect between a catalog guard and
' inline IF EXISTS. SqlCode first fixes the base template. Then, for SQL Server and Fabric only,
' it wraps that template in an optional INFORMATION_SCHEMA.TABLES check that uses the table's
' DbPrefix, schema and name.
Imports System.Text

Class DropTable
    Inherits SqlStm
    Private ReadOnly IfExists As Boolean
    Private ReadOnly TableName As TableName

    Sub New(t As TableName, modifier As CreateModifiers)
        MyBase.New(InstructionType.DropTable)
        Me.TableName = t
        Me.IfExists = (modifier = CreateModifiers.IfExists)
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim sqlStmBase As String = "DROP TABLE {0}"
        ' SQL Server (and Fabric) get a catalog guard below; RenreVo and the other SQL dialects
        ' (PostgreSQL, DuckDB...) put IF EXISTS inline.
        Dim transactSql = config.IsSql AndAlso (config.Dialect = SqlDialect.SQLServer OrElse config.Dialect = SqlDialect.Fabric)
        If (Not transactSql) And Me.IfExists Then
            sqlStmBase = "DROP TABLE IF EXISTS {0}"
        End If

        Dim sqlStm As String = String.Format(sqlStmBase, Me.TableName.Code(config))
        Dim ret As SqlString
        If transactSql Then
            Dim sql As New StringBuilder
            If Me.IfExists Then
                ' Example: schema dbo and name T give a guard ending TABLE_SCHEMA='dbo' AND
                ' TABLE_NAME='T' AND TABLE_TYPE='BASE TABLE'), so a view with the same name does
                ' not trigger the drop.
                sql.Append(String.Format("IF EXISTS (SELECT 1 FROM {0}INFORMATION_SCHEMA.TABLES WHERE ", Me.TableName.DbPrefix))
                If Me.TableName.HasSchema Then
                    sql.Append(String.Format("TABLE_SCHEMA='{0}' AND ", Me.TableName.Schema))
                End If
                sql.AppendLine(String.Format("TABLE_NAME='{0}' AND TABLE_TYPE='BASE TABLE')", Me.TableName.Name))
            End If
            sql.AppendLine(sqlStm)
            ret = sql.ToString()
        Else
            ret = sqlStm
        End If
        Return ret
    End Function
End Class
