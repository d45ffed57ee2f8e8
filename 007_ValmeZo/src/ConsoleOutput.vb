' Writes coloured text to the console and restores the previous foreground colour after each
' write. Coloured writes are also mirrored into the shared OutputLog builder. Helpers for log
' messages, errors, execution results, key/value pairs and markdown tables all funnel into
' WriteColoredLine or WriteColored. WriteLine(String) writes straight to the console and skips
' OutputLog. The input side prompts with a normalized "name: " label, converts typed answers with
' a default, and asks step by step for a SQL Server data source whose connection it then tests.
Imports System.Text
Imports Sydadex.Sql

Public MustInherit Class ConsoleOutput
    Implements IStatic
    ''' <summary>
    ''' Collects all text passed through WriteColoredLine and WriteColored, with line breaks only
    ''' where WriteColoredLine was used.
    ''' </summary>
    Public Shared OutputLog As New Text.StringBuilder
    Shared Sub WriteLine(message As LogMessage)
        Dim MantenerColor = Console.ForegroundColor
        ' Precedence: an important message is white whatever its style; otherwise Error is red, Ok
        ' is green, and anything else keeps the current colour.
        Dim color = If(
                message.IsImportant,
                ConsoleColor.White,
                If(message.Style = MessageStyle.Error,
                    ConsoleColor.Red,
                    If(
                        message.Style = MessageStyle.Ok,
                        ConsoleColor.Green,
                        MantenerColor)))
        WriteColoredLine(message.Text, color)
        Console.ForegroundColor = MantenerColor
    End Sub
    Shared Sub WriteLine(Optional message As String = "")
        Console.WriteLine(message)
    End Sub

    Shared Sub WriteLineYellow(message As String)
        WriteColoredLine(message, ConsoleColor.Yellow)
    End Sub

    Shared Sub WriteLineGreen(message As String)
        WriteColoredLine(message, ConsoleColor.Green)
    End Sub

    Shared Sub WriteKeyValue(Of T)(key As String, value As T)
        WriteLineYellow($"{key}: {value.ToString}")
    End Sub

    Shared Sub WriteLineWhite(message As String)
        WriteColoredLine(message, ConsoleColor.White)
    End Sub
    Shared Sub WriteWhite(message As String)
        WriteColored(message, ConsoleColor.White)
    End Sub
    Shared Sub WriteGreen(message As String)
        WriteColored(message, ConsoleColor.Green)
    End Sub
    Shared Sub WriteMarkdownTable(Of T)(items As IEnumerable(Of T),
                                        Optional columns As IEnumerable(Of String) = Nothing)
        WriteLineWhite(items.MarkdownTable(columns))
    End Sub
    Shared Sub WriteLineError(ex As Exception)
        Dim format = Function(e As Exception) $"{e.GetType.ToString}: {e.Message}"
        WriteLineError(format(ex))
        ' Only one level of inner exception is printed, and only for CronoException; other
        ' exception types show just their own type and message.
        If TypeOf ex Is CronoException And ex.InnerException IsNot Nothing Then
            WriteLineError(format(ex.InnerException))
        End If
    End Sub
    Shared Sub WriteLine(result As ExecutionResult)
        If result.IsCorrect Then
            WriteLineGreen(result.Message)
        Else
            WriteLineError(result.Message)
        End If
    End Sub

    Shared Sub WriteLineError(message As String)
        WriteColoredLine(message, ConsoleColor.Red)
    End Sub

    Shared Sub WriteColoredLine(message As String, color As ConsoleColor)
        Dim MantenerColor = Console.ForegroundColor
        Console.ForegroundColor = color
        Console.WriteLine(message)
        Console.ForegroundColor = MantenerColor
        OutputLog.AppendLine(message)
    End Sub

    Shared Sub WriteColored(message As String, color As ConsoleColor)
        Dim MantenerColor = Console.ForegroundColor
        Console.ForegroundColor = color
        Console.Write(message)
        Console.ForegroundColor = MantenerColor
        OutputLog.Append(message)
    End Sub

    Shared Function Input(parameterName As String) As String
        ' Normalizes the label so "Server:" and "Server" give the same prompt; for example "Name:
        ' " trims to "Name:", then loses the colon and is shown as "Name: ".
        parameterName = parameterName.Trim.TrimEnd(":"c)
        Console.Write($"{parameterName}: ")
        Return Console.ReadLine.TrimAllWhitespace
    End Function
    ''' <summary>
    ''' Prompts in order for server, user, password and database. The password is asked only when
    ''' IntegratedSecurity is False after the user name is set. A blank user name is stored as
    ''' Nothing. The data source is returned after the test result is printed, whether or not the
    ''' test succeeded.
    ''' </summary>
    Shared Function InputDatasource() As IDataSource
        Dim ds As New DatasourceSqlServer

        ds.Server = Input(Language.Literals.ServerName)
        ds.Username = Input(Language.Literals.User).NullIfEmpty
        If Not ds.IntegratedSecurity Then
            ds.Password = Input("Password")
        End If
        ds.DatabaseName = Input(Language.Literals.Database)
        WriteLine(Language.Literals.CheckingConnectionElipsis)
        WriteLine(ds.TestConnection)

        Return ds
    End Function

    ''' <summary>
    ''' Blank input returns defaultValue unchanged; for example Input("Port", 1433) with an empty
    ''' answer gives 1433. Any other answer is converted with ConvertTo(Of T).
    ''' </summary>
    Shared Function Input(Of T)(parameterName As String,
                                defaultValue As T) As T
        Dim value = Input(parameterName).NullIfEmpty
        If value Is Nothing Then Return defaultValue
        Return value.ConvertTo(Of T)(Nothing)
    End Function


End Class
