' Splits command-line arguments into leading positional parameters and named options, each option
' holding at most one value, and can rebuild a command line from them. Typed lookups use the
' ConsoleOptions member's name as the key and convert the stored text with ConvertTo.
Imports Sydadex.Sql
Imports ValmeZo.Language

''' <summary>
''' Representa los argumentos de la línea de comandos.
''' </summary>
Public Class ConsoleArguments

    Property Parameters As List(Of String)
    Property Options As New StringDictionary(Of String)

    Sub New(argumentLine As String)
        Me.New(argumentLine.SplitArguments)
    End Sub

    Sub New(args As IEnumerable(Of String))
        ' Parameters stop at the first argument beginning with a dash; for a, b, -x, 1 they are a
        ' and b.
        Me.Parameters = args.EmptyIfNull.TakeWhile(Function(arg) Not arg.StartsWith("-")).ToList

        Dim optionName As String = Nothing
        Dim optionValue As String = String.Empty

        For Each arg In args.Skip(Me.Parameters.Count)

            If arg.StartsWith("-") Then
                If optionName IsNot Nothing Then
                    Me.Options.Add(optionName, optionValue.EmptyIfNull)
                End If
                ' All leading dashes are removed, so -x and --x give the same key; a Nothing value
                ' marks that this option may still take one value.
                optionName = arg.TrimStart("-"c)
                optionValue = Nothing
            ElseIf optionValue Is Nothing Then
                optionValue = arg
            Else
                ' A second value after the same option, as in -x 1 2, is rejected.
                Throw New SydadexException(String.Format(Literals.FoundArgumentParameterBetweenQuotesInAnUnexpectedPosition, arg))
            End If
        Next

        ' The last option is stored here, with an empty value if no argument followed it.
        If optionName IsNot Nothing Then
            Me.Options.Add(optionName, optionValue.EmptyIfNull)
        End If

    End Sub

    Function GetOption(optionName As String) As String
        Return Me.Options.GetIfExists(optionName)
    End Function

    Public Overrides Function ToString() As String
        Dim lst As List(Of String) = New List(Of String)
        lst.AddRange(Me.Parameters.Select(Function(p) p.QuoteConsoleArgument))
        For Each opt In Me.Options
            ' Every option is written back with two dashes, whatever it was parsed with.
            lst.Add(String.Format("--{0}", opt.Key))
            lst.Add(opt.Value.QuoteConsoleArgument)
        Next
        Return lst.SkipNulls.JoinSpace.EnUnaLinea
    End Function

    Default Public ReadOnly Property ContainsOption(key As String) As Boolean
        Get
            Return Options.ContainsKey(key)
        End Get
    End Property

    Default Public ReadOnly Property ContainsOption(opt As ConsoleOptions) As Boolean
        Get
            Return Me.ContainsOption(opt.ToString)
        End Get
    End Property

    Public Function GetOption(Of T)(opt As ConsoleOptions, Optional defaultValue As T = Nothing) As T
        Return If(Me.ContainsOption(opt), Options.GetIfExists(opt.ToString).ConvertTo(Of T), defaultValue)
    End Function

    Public ReadOnly Property Project As String
        Get
            Return Me.GetOption(Of String)(ConsoleOptions.Project)
        End Get
    End Property

End Class
