''' <summary>
''' Emits a DROP SCHEMA for one schema name. IfExists chooses between a bare drop and a guarded one,
''' as set out inside SqlCode.
''' </summary>
Class DropSchema
    Inherits SqlStm
    Private ReadOnly IfExists As Boolean
    Private ReadOnly SchemaName As SchemaName

    Sub New(schema As SchemaName, modifier As CreateModifiers)
        MyBase.New(InstructionType.DropTable)
        Me.SchemaName = schema
        Me.IfExists = (modifier = CreateModifiers.IfExists)
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim schName As SqlString = Me.SchemaName.Code(config)
        Dim sql As SqlString
        If Not Me.IfExists Then
            sql = String.Format("DROP SCHEMA {0}", schName)
        Else
            ' Only RenreVo gets DROP SCHEMA IF EXISTS. Every other dialect gets the
            ' INFORMATION_SCHEMA.SCHEMATA check.
            If config.IsRenreVo Then
                sql = String.Format("DROP SCHEMA IF EXISTS {0}", schName)
            Else
                Dim sb As New Text.StringBuilder
                ' The catalog filter compares against the schema's Name as a string literal, while
                ' the DROP line uses the config-rendered name. AppendLine puts the DROP on its own
                ' line after the IF.
                sb.AppendLine(String.Format("IF EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.SCHEMATA WHERE SCHEMA_NAME='{0}')", Me.SchemaName.Name))
                sb.AppendLine(String.Format("DROP SCHEMA {0}", schName))
                sql = sb.ToString()
            End If
        End If
        Return sql
    End Function
End Class
