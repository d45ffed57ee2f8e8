' Maps one calendar day to the Github Dates table, with that day as the primary key and its year,
' month number and month name derived from it.
Imports ValmeZo
Imports Sydadex.Sql

<TableName("Github", "Dates")>
Public Class CronodoroDate
    <PrimaryKey>
    Public Property [Date] As Date
    Sub New(date1 As Date)
        [Date] = date1
    End Sub

    ''' <summary>
    ''' Year is returned as text, while MonthNumber stays an Integer.
    ''' </summary>
    Public ReadOnly Property Year() As String
        Get
            Return CStr([Date].Year)
        End Get
    End Property

    Public ReadOnly Property MonthNumber() As Integer
        Get
            Return [Date].Month
        End Get
    End Property

    Public ReadOnly Property Month() As String
        Get
            Return [Date].MonthName
        End Get
    End Property
End Class
