''' <summary>
''' Builds an ALTER DATABASE statement from the database name's code followed by the alteration's
''' code, which supplies the clause itself, such as a SET option or a collation.
''' </summary>
Friend Class AlterDatabaseStm
    Inherits SqlStm
    ReadOnly DatabaseName As DbName
    ReadOnly Alteration As DatabaseAlteration
    Public Sub New(db As DbName, alter As DatabaseAlteration)
        MyBase.New(InstructionType.AlterDatabase, db)
        DatabaseName = db
        Alteration = alter
    End Sub
    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim dbCode = DatabaseName.Code(config)
        Return $"ALTER DATABASE {dbCode} {Alteration.Code(config)}"
    End Function
End Class
