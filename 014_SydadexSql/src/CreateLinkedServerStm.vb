''' <summary>
''' Produces the SQL text that creates a linked server, in one of two forms chosen by the config.
''' When config.IsRenreVo is set, Codes yields a single CREATE LINKED SERVER ... WITH (...)
''' statement built from the assignment list. Otherwise it yields calls to sp_addlinkedserver and
''' sp_addlinkedsrvlogin, with each parameter value looked up by name in the assignment list through
''' ParamAssignation. With IfnotExists, those two calls are wrapped in one batch guarded by a
''' sys.servers lookup.
''' </summary>
Friend Class CreateLinkedServerStm
    Inherits SqlStm


    Private ReadOnly DatabaseName As DbName
    Private ReadOnly IfnotExists As Boolean
    Private ReadOnly AssigmentList As AssignmentList

    Sub New(db As DbName,
            ifNotExists As Boolean,
            assignment As AssignmentList)
        MyBase.New(InstructionType.CreateLinkedServer, db)
        Me.DatabaseName = db
        Me.IfnotExists = ifNotExists
        ' When no list is passed, an empty AssignmentList is used instead, so later lookups and
        ' the Items.Count test need no null check.
        Me.AssigmentList = assignment.IfIsNull(New AssignmentList)
    End Sub

    ReadOnly Property Name As String
        Get
            Return Me.DatabaseName.Name
        End Get
    End Property


    'ejemplo sqlite : 
    '
    'EXEC sp_addlinkedserver 
    '@server=@rdbms, 
    '@srvproduct='', 
    '@provider='MSDASQL', 
    '@datasrc=@path, 
    '@location='', 
    '@provstr='Driver=SQLite;Database={databasename}', 
    '@catalog=''
    '

    Private Function Procedure1() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("EXEC sp_addlinkedserver")
        ' Every parameter in this fixed order appears in the call even when it has no assignment,
        ' rendered by ParamAssignation as @name='value'.
        Dim items = {"server",
                     "srvproduct",
                     "provider",
                     "datasrc",
                     "location",
                     "provstr",
                     "catalog"}.Select(Function(name) ParamAssignation(name))
        sb.AppendLine(items.JoinCommaLines.Tabulado)
        Return sb.ToString
    End Function
    'Ejemplo sqlite
    'EXEC sp_addlinkedsrvlogin 
    '@rmtsrvname=@name, 
    '@useself='false', 
    '@rmtuser='', 
    '@rmtpassword=''

    Private Function Procedure2() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("EXEC sp_addlinkedsrvlogin")
        Dim items = {"rmtsrvname",
                    "useself",
                    "rmtuser",
                    "rmtpassword"}.Select(Function(name) ParamAssignation(name))
        sb.AppendLine(items.JoinCommaLines.Tabulado)
        Return sb.ToString
    End Function

    Private Function ParamAssignation(paramName As String) As String
        Dim value = Me.AssigmentList.Evaluate(Of String)(paramName)
        If value Is Nothing Then
            If paramName = "server" Then value = Me.Name
            If paramName = "provider" Then value = "sqlncli"
            If paramName = "rmtsrvname" Then value = Me.Name
            If paramName = "useself" Then value = "false"
        End If

        Return $"@{paramName}='{value.EmptyStringIfNull.Replace("'", "''")}'"
    End Function


    Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)

        If config.IsRenreVo Then
            Dim sb As New System.Text.StringBuilder
            Dim ifNot = If(Me.IfnotExists, " IF NOT EXISTS", "")
            sb.AppendLine($"CREATE LINKED SERVER{ifNot} {Me.DatabaseName.Code(config)} WITH (")
            sb.AppendLine(Me.AssigmentList.Code(config).Tabulado)
            sb.AppendLine(")")
            Dim str = sb.ToString
            ' With no assignments, the WITH block is collapsed through EnUnaLinea so the statement
            ' comes out on one line.
            If Me.AssigmentList.Items.Count = 0 Then str = str.EnUnaLinea
            Yield str
        Else
            ' Without the guard, the two procedure calls are yielded as separate SqlString items.
            If Me.IfnotExists = False Then
                Yield Procedure1()
                Yield Procedure2()
            Else
                Dim sb As New Text.StringBuilder
                ' The guarded form is yielded as one string so that the IF covers both calls
                ' inside BEGIN...END; the name is quote-doubled the same way as the parameter
                ' values.
                sb.AppendLine($"IF NOT EXISTS (select name from sys.servers where upper(name)='{Me.Name.EmptyStringIfNull.Replace("'", "''")}')")
                sb.AppendLine($"BEGIN")
                sb.AppendLine()
                sb.AppendLine(Procedure1.TabuladoTalCual)
                sb.AppendLine()
                sb.AppendLine(Procedure2.TabuladoTalCual)
                sb.AppendLine()
                sb.AppendLine($"END")
                Yield sb.ToString
            End If
        End If

    End Function


End Class
