' Records who published, on which machine and when, and formats those values as localized lines of
' text.
Imports System.Text

Public Class PublicationInfo
    Implements IPublicationInfo


    ''' <summary>
    ''' All three values are taken once, at construction; Date.Now gives local time, and the setters
    ''' can replace them later.
    ''' </summary>
    Public Sub New()
        [Date] = Date.Now
        WindowsUser = Environment.UserName
        MachineName = Device.ComputerName
    End Sub

    ''' <summary>
    ''' Each value fills a localized format string and is followed by a line break, so the result
    ''' has three lines, the last also terminated.
    ''' </summary>
    Public Function Description() As String Implements IPublicationInfo.Description
        Dim Texto As New StringBuilder

        Texto.AppendLine(String.Format(Language.Literals.DateColonParameter, [Date].ToLocalDateTimeString))
        Texto.AppendLine(String.Format(Language.Literals.UserColonParameter, WindowsUser))
        Texto.AppendLine(String.Format(Language.Literals.MachineNameColonParameter, MachineName))

        Return Texto.ToString
    End Function

    Public Property [Date]() As Date Implements IPublicationInfo.Date

    Public Property WindowsUser() As String Implements IPublicationInfo.WindowsUser

    Public Property MachineName() As String Implements IPublicationInfo.MachineName

End Class
