' Log message that covers a time span. Reading Style goes through the overridable GetTextStyle, so
' subclasses decide what is shown, while setting Style writes the stored base value.
Imports Sydadex.Sql
Public Class IntervalLogMessage
    Inherits LogMessage
    Public Overrides Property Style As MessageStyle
        Get
            Return GetTextStyle()
        End Get
        Set(value As MessageStyle)
            MyBase.Style = value
        End Set
    End Property
    Public Overridable ReadOnly Property EndDate As Date?
    Public Sub New(text As String)
        MyBase.New(text, MessageStyle.Informative)
    End Sub
    Public Sub New(text As String, style As MessageStyle)
        MyBase.New(text, style)
    End Sub
    Protected Overridable Function GetTextStyle() As MessageType
        ' Once an end date exists the message reads as Error. Before that it shows the stored
        ' style.
        If EndDate.HasValue Then
            Return MessageType.Error
        End If
        Return MyBase.Style
    End Function
End Class
