''' <summary>
''' Drop constraint with its name. Asdopt the alter table syntax in order to be transpileable to MySQL
''' </summary>
Friend Class TableAlterationDropConstraint
    Inherits TableAlteration

    ''' <summary>
    ''' Name of dcontraint
    ''' </summary>
    Private ReadOnly DropConstraintName As ConstraintName

    Public Sub New(name As ConstraintName)
        DropConstraintName = name
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim ifE As Boolean = Modifier = CreateModifiers.IfExists
        ' IF EXISTS is written inline only when config.IsSql is False. When it is True, the
        ' existence check comes from the IF EXISTS query that FullAlterTableCode puts before
        ' the statement.
        Return $"DROP CONSTRAINT {If(Not config.IsSql And ifE, "IF EXISTS ", "")}{DropConstraintName.Code(config)}"
    End Function

    Public Overrides Function Name() As String
        Return DropConstraintName.Name
    End Function

End Class
