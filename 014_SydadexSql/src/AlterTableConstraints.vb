''' <summary>
''' Renders ALTER TABLE for one table with CHECK or NOCHECK CONSTRAINT ALL, as chosen by EsCheck.
''' </summary>
Friend Class AlterTableConstraints
    Inherits SqlStm
    ReadOnly TableName As TableName
    ReadOnly EsCheck As Boolean
    ReadOnly WithCheck As String
    Sub New(tabla As TableName, withCheck As String, esCheck As Boolean)
        MyBase.New(InstructionType.AlterTableConstraint)
        Me.TableName = tabla
        Me.WithCheck = withCheck
        Me.EsCheck = esCheck
    End Sub
    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim check = If(EsCheck, "CHECK", "NOCHECK")
        ' Only a WithCheck that is not Nothing is put in front of the keyword, separated by a
        ' space.
        If WithCheck IsNot Nothing Then check = $"{WithCheck} {check}"
        Return $"ALTER TABLE {TableName.Code(config)} {check} CONSTRAINT ALL"
    End Function
End Class
