Imports Sydadex.Sql
Imports System.IO

''' <summary>
''' Representa una acción personalizada en un dashboard que ejecuta un ejecutable con determinados parámetros y  en un directorio concreto.
''' </summary>
<SDL("CUSTOM DASHBOARD ACTION")>
Public Class CustomDashboardAction

    Public Property Name As String
    Public Property Description As String
    Public Property Executable As String
    Public Property Arguments As String
    Public Property ExecutionDirectory As DirectoryInfo

    Public Function GetExecutableFile() As FileInfo

        ' A Nothing or empty Executable returns Nothing instead of raising an error.
        If Executable.IsNullOrEmpty Then Return Nothing

        ' Rooted paths are used as given. Bare or relative names are resolved through
        ' Files.FindExecutable.
        If Path.IsPathRooted(Executable) Then
            Return Me.Executable.ToFileInfo()
        Else
            Return Files.FindExecutable(Executable)
        End If

    End Function

End Class
