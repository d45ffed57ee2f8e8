''' <summary>
''' Renders an ALTER DATABASE statement by joining the database name's code and the alteration's
''' code, both produced under the same config.
''' </summary>
Friend Class AlterDatabaseStm
  Inherits SqlStm

  Private ReadOnly DatabaseName As DbName
  Private ReadOnly Alteration As DatabaseAlteration

  Public Sub New(db As DbName, alter As DatabaseAlteration)
    ' The database name also becomes the statement's main identifier.
    MyBase.New(InstructionType.AlterDatabase, db)
    Me.DatabaseName = db
    Me.Alteration = alter
  End Sub

  Friend Overrides Function SqlCode(config As Config) As SqlString
    Dim dbCode = DatabaseName.Code(config)
    Return $"ALTER DATABASE {dbCode} {Alteration.Code(config)}"
  End Function

End Class
