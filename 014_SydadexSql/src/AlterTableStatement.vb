''' <summary>
''' Renders an ALTER TABLE statement for one table and reports whether its alteration adds a foreign
''' key constraint.
''' </summary>
Friend Class AlterTableStatement
    Inherits SqlStm
    Friend ReadOnly TableName As TableName
    Dim TableAlteration As TableAlteration
    Sub New(tabla As TableName, alteration As TableAlteration)
        MyBase.New(InstructionType.AlterTable, tabla)
        Me.TableName = tabla
        Me.TableAlteration = alteration
    End Sub
    Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
        ' When IsSql is set, the alteration may expand into several statements. Otherwise exactly
        ' one statement comes from AlterTableCode.
        If config.IsSql Then
            Return TableAlteration.FullAlterTableCode(TableName, config)
        End If
        Return {TableAlteration.AlterTableCode(TableName, config)}
    End Function
    ReadOnly Property IsAddForeignKeyConstraint As Boolean
        Get
            Return TableAlteration.IsAddForeignKeyConstraint
        End Get
    End Property
End Class
