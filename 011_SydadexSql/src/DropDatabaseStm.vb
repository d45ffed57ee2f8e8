''' <summary>
''' Emits DROP DATABASE for one database name, rendered through the name's own Code for the current
''' config, with no existence guard.
''' </summary>
Class DropDatabaseStm
    Inherits SqlStm

    Private ReadOnly Database As DbName

    Public Sub New(name As DbName)
        MyBase.New(InstructionType.DropProcedure)
        Me.Database = name
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim dbName As SqlString = Me.Database.Code(config)
        Dim sql = String.Format("DROP DATABASE {0}", dbName)
        Return sql
    End Function
End Class
