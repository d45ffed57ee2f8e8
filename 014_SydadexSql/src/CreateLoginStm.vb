''' <summary>
''' Renders a CREATE LOGIN statement with its WITH options flattened onto one line. For IsRenreVo
''' configs it uses an inline IF NOT EXISTS clause; other configs get a preceding existence check
''' against sys.server_principals for type 'S' logins.
''' </summary>
Friend Class CreateLoginStm
    Inherits SqlStm

    Private ReadOnly Login As Login
    Private ReadOnly IfNotExists As Boolean
    Private ReadOnly Assigments As AssignmentList
    Sub New(login As Login, ifNotExists As Boolean, items As AssignmentList)
        MyBase.New(InstructionType.CreateLogin)
        Me.Login = login
        Me.IfNotExists = ifNotExists
        Me.Assigments = items
    End Sub

    Friend Overrides Function [Code](config As Config) As SqlString
        Dim name As SqlString = Me.Login.Code(config)
        Dim withh As String = Me.Assigments.Code(config).EnUnaLinea
        If config.IsRenreVo And IfNotExists Then
            Return $"CREATE LOGIN IF NOT EXISTS {name} WITH {withh}"
        Else
            Dim builder As New System.Text.StringBuilder
            If Me.IfNotExists Then
                ' The IF line and the CREATE LOGIN are returned in one string, so the IF governs
                ' the CREATE.
                builder.AppendLine($"IF NOT EXISTS (SELECT * FROM sys.server_principals WHERE name = '{name.ToString().Replace("'", "''")}' AND type='S')")
            End If
            builder.Append($"CREATE LOGIN {name} WITH {withh}")
            Return builder.ToString()
        End If
    End Function

End Class
