''' <summary>
''' Adds a default constraint. Asdopt the alter table syntax in order to be transpileable to MySQL
''' </summary>
Friend Class TableAlterationDefaultConstraint
    Inherits TableAlteration

    ''' <summary>
    ''' Default constraint to add
    ''' </summary>
    Public Property DefaultConstraint As DefaultConstraint

    Public Sub New(name As DefaultConstraint)
        Me.DefaultConstraint = name
    End Sub

    ''' <summary>
    ''' Only the ADD clause is built here. The base AlterTableCode wraps it in ALTER TABLE with
    ''' the table name.
    ''' </summary>
    Friend Overrides Function Code(config As Config) As SqlString
        Dim defcon As TableName = Me.AscendienteTipo(Of AlterTableStatement)?.TableName
        Return $"ADD {DefaultConstraint.CodeInAlterTable(config)}"
    End Function

End Class
