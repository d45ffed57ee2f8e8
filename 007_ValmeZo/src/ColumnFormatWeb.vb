' Holds the display settings for one column and turns them into a format string through
' DisplayFormat, which picks a builder by the format type and passes it only the settings that
' type uses; the properties can be changed freely before each call.
Imports System.ComponentModel.DataAnnotations

Public Class ColumnFormatWeb : Implements IColumnFormatWeb

    Public Property ColumnFormatType As ColumnFormatType Implements IColumnFormatWeb.ColumnFormatType
    Public Property NumberDecimalDigits As Integer Implements IColumnFormatWeb.NumberDecimalDigits
    Public Property ShowThousandsSeparator As Boolean Implements IColumnFormatWeb.ShowThousandsSeparator
    Public Property DateFormat As String Implements IColumnFormatWeb.DateFormat
    Public Property CurrencySymbol As String Implements IColumnFormatWeb.CurrencySymbol
    ''' <summary>
    ''' A new instance formats as plain text, so DisplayFormat returns an empty string until the
    ''' format type is changed.
    ''' </summary>
    Public Sub New()
        ColumnFormatType = ColumnFormatType.Text
        NumberDecimalDigits = 0
        ShowThousandsSeparator = True
        DateFormat = "d"
        CurrencySymbol = "€"
    End Sub

    Public Function DisplayFormat() As String
        Select Case ColumnFormatType
            Case ColumnFormatType.Text
                Return String.Empty
            Case ColumnFormatType.Currency
                Return CurrencyFormat.GetDisplayFormat(NumberDecimalDigits, CurrencySymbol)
            Case ColumnFormatType.Date
                Return DateFormat
            Case ColumnFormatType.Number
                Return NumberFormat.GetDisplayFormat(NumberDecimalDigits, ShowThousandsSeparator)
            Case ColumnFormatType.Percentage
                Return PercentageFormat.GetDisplayFormat(NumberDecimalDigits)
            ' A type not listed above yields Nothing, unlike Text, which yields an empty string.
            Case Else
                Return Nothing
        End Select
    End Function
End Class
