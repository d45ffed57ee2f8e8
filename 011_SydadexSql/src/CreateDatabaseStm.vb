''' <summary>
''' Statement nodes for database-level commands: CREATE DATABASE with an optional IF NOT EXISTS and
''' collation, and USE. For IsSql output the IF NOT EXISTS becomes an IF DB_ID(...) IS NULL guard
''' line placed before a plain CREATE DATABASE, while the other dialect writes the clause inline.
''' </summary>
Class CreateDatabaseStm
    Inherits SqlStm



    Sub New(db As DbName, ifNotExists As Boolean, collation As Collation)
        MyBase.New(InstructionType.CreateDatabase, db)
        Me.DatabaseName = db
        Me.IfnotExists = ifNotExists
        Me.Collation = collation
    End Sub

    Public Overrides Function StatementSubtype() As String
        If IfnotExists Then Return "CREATE DATABASE IF NOT EXISTS"
        Return MyBase.StatementSubtype()
    End Function

    Private ReadOnly DatabaseName As DbName
    Private ReadOnly IfnotExists As Boolean
    Private ReadOnly Collation As Collation

    Friend Overrides Function SqlCode(config As Config) As SqlString
        Dim stmCodigo As String
        Dim stm = "CREATE DATABASE {0}"
        ' For IsSql the format stays plain CREATE DATABASE, because the existence check is added
        ' later as a separate guard line.
        If Not config.IsSql And IfnotExists Then stm = "CREATE DATABASE IF NOT EXISTS {0}"
        If Me.Collation IsNot Nothing Then
            stm = stm & " " & Me.Collation.Code(config)
        End If
        stmCodigo = String.Format(stm, Me.DatabaseName.Code(config))

        If config.IsSql Then
            Dim sb As New System.Text.StringBuilder
            ' This uses Name rather than Code, so the unquoted name goes inside the string
            ' literal; for database Sales the output is "IF DB_ID('Sales') IS NULL" followed by
            ' the CREATE line.
            If Me.IfnotExists Then sb.AppendLine($"IF DB_ID('{Me.DatabaseName.Name}') IS NULL")
            sb.AppendLine(stmCodigo)
            Return sb.ToString
        Else
            Return stmCodigo
        End If
    End Function

End Class


''' <summary>
''' (my)sql solo
''' </summary>
''' <remarks></remarks>
Class UseDatabaseStm
    Inherits SqlStm
    Sub New(db As DbName)
        MyBase.New(InstructionType.UseDatabase)
        Me.DatabaseName = db
    End Sub

    Private ReadOnly DatabaseName As DbName
    Friend Overrides Function SqlCode(config As Config) As SqlString
        ' The database name is rendered through its own Code, so any quoting follows the config
        ' dialect.
        Return String.Format("USE {0}", Me.DatabaseName.Code(config))
    End Function

End Class
