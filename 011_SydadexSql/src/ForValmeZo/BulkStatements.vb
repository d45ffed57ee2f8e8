''' <summary>
''' BULK table AS query WITH (options): loads the rows of a query into a table that it creates (the
''' engine runs it as a BulkStatementAction). No rule of the grammar here builds it yet.
''' </summary>
Public Class BulkStatement
    Inherits SqlStm

    Public ReadOnly Property TableIdentifier As IIdentifier
    Public ReadOnly Property Query As ISydadexConsulta
    Private ReadOnly Options As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(table As IIdentifier, query As ISydadexConsulta, options As IDictionary(Of String, Object))
        MyBase.New(InstructionType.CreateBulk)
        Me.TableIdentifier = table
        Me.Query = query
        If options IsNot Nothing Then
            For Each o In options
                Me.Options(o.Key) = o.Value
            Next
        End If
    End Sub

    Public Function ExistsOption(name As String) As Boolean
        Return Options.ContainsKey(name)
    End Function

    ''' <summary>The option's value as T; the default of T when the statement does not give it.</summary>
    Public Function GetOption(Of T)(name As String) As T
        Dim value As Object = Nothing
        If Not Options.TryGetValue(name, value) Then Return Nothing
        Return CType(GetType(T).CreateFrom(value), T)
    End Function

    Friend Overrides Function SqlCode(config As Config) As SqlString
        If config.IsSql Then Return Nothing
        Dim withOptions = If(Options.Count = 0, "", $" WITH ({String.Join(", ", Options.Select(Function(o) $"{o.Key}={SydadexConvert.SydadexSerialize(o.Value)}"))})")
        Return $"BULK {TableIdentifier?.FullName} AS {Query?.RenreVo}{withOptions}"
    End Function

End Class

''' <summary>EXECUTE BULK table: runs the bulk load declared for the table.</summary>
Public Class ExecuteBulkStatement
    Inherits SqlStm

    Public ReadOnly Property TableIdentifier As IIdentifier

    Friend Sub New(table As IIdentifier)
        MyBase.New(InstructionType.ExecuteBulk)
        Me.TableIdentifier = table
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        If config.IsSql Then Return Nothing
        Return $"EXECUTE BULK {TableIdentifier?.FullName}"
    End Function

End Class

''' <summary>CMD 'program' 'argument'...: runs a program of the machine (the engine runs it as a ShellCommand action).</summary>
Public Class CmdStatement
    Inherits SqlStm

    Public ReadOnly Property FileName As String
    Public ReadOnly Property Arguments As IEnumerable(Of String)

    Friend Sub New(fileName As String, arguments As IEnumerable(Of String))
        MyBase.New(InstructionType.Cmd)
        Me.FileName = fileName
        Me.Arguments = If(arguments, New String() {}).ToList
    End Sub

    Friend Overrides Function SqlCode(config As Config) As SqlString
        If config.IsSql Then Return Nothing
        Return $"CMD {StringSerializer.EntreComilla(FileName)} {String.Join(" ", Arguments.Select(Function(a) StringSerializer.EntreComilla(a)))}".Trim
    End Function

End Class
