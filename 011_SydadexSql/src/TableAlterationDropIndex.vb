''' <summary>
''' Drops an index. SQL Server gets a standalone DROP INDEX name ON table statement. Other targets
''' get DROP INDEX wrapped in the base ALTER TABLE statement.
''' </summary>
Friend Class TableAlterationDropIndex
    Inherits TableAlteration

    Public Property IndexName As IndexName

    Public Sub New(name As IndexName)
        Me.IndexName = name
    End Sub


    Friend Overrides Function Code(config As Config) As SqlString
        Return $"DROP INDEX {IndexName.Code(config)}"
    End Function

    Friend Overrides Function AlterTableCode(TableName As TableName, config As Config) As SqlString
        If config.IsSql Then
            Return $"DROP INDEX {IndexName.Code(config)} ON {TableName.Code(config)};"
        End If
        Return MyBase.AlterTableCode(TableName, config)
    End Function
End Class
