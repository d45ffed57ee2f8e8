Class DropViewStm
    Inherits SqlStm
    Private ReadOnly ViewName As ViewName
    Private ReadOnly IfExists As Boolean

    Sub New(name As ViewName, modifier As CreateModifiers)
        MyBase.New(InstructionType.DropView, name)
        Me.ViewName = name
        Me.IfExists = (modifier = CreateModifiers.IfExists)
    End Sub

    ''' <summary>
    ''' SQL Server yields an optional USE, then the TABLES guard filtered on TABLE_TYPE='VIEW' and a
    ''' schema-qualified DROP as one text. Other dialects use DROP VIEW IF EXISTS.
    ''' </summary>
    Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
        Dim sqlStm As String
        sqlStm = "DROP VIEW {0};"
        ' Only SQL Server (and Fabric) lack DROP VIEW IF EXISTS; the other SQL dialects take it as RenreVo does.
        If config.IsSql AndAlso (config.Dialect = SqlDialect.SQLServer OrElse config.Dialect = SqlDialect.Fabric) Then
            If Me.ViewName.TieneDatabase Then
                Yield "USE " & Me.ViewName.DatabaseName()
            End If
        Else
            GoTo SKIP
        End If

        Dim sql As New Text.StringBuilder
        If Me.IfExists Then
            ' No DbPrefix here. When the name has a database part, the preceding USE selects it.
            sql.Append("IF EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.TABLES WHERE ")
            If Me.ViewName.HasSchema Then
                sql.Append(String.Format("TABLE_SCHEMA='{0}' AND ", Me.ViewName.Schema))
            End If
            sql.AppendLine(String.Format("TABLE_NAME='{0}' AND TABLE_TYPE='VIEW')", Me.ViewName.Name))
        End If
        sql.AppendLine(String.Format(sqlStm, Me.ViewName.NombreConEsquema))
        Yield sql.ToString()
        ' Ends the SQL path before the non-SQL code under the label.
        Exit Function

SKIP:
        If Me.IfExists Then
            sqlStm = "DROP VIEW IF EXISTS {0}"
        End If
        ' Without IfExists, the template keeps its trailing semicolon.
        Yield String.Format(sqlStm, Me.ViewName.Code(config))
    End Function

End Class
