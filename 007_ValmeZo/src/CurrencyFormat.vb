' Describes a serializable currency column format built from a decimal count and a symbol, with
' the symbol taken from the current thread culture in both constructors. Each IFormat method
' renders those two values for one target, and ToDxFormat also maps the symbol back to an ISO code
' through IsoCurrencySymbolFromCurrencySymbol.
Imports Sydadex.Sql
Imports System.Globalization
' <summary>
' Clase de formato de moneda que es serializable
' </summary>
<SDL("CURRENCY FORMAT")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.Currency))>
Public Class CurrencyFormat
  Implements IFormat

  Public Sub New()
    CurrencySymbol = CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol
  End Sub

  Public Sub New(numberOfDecimals As Integer)
    CurrencySymbol = CurrentThread.CurrentCulture.NumberFormat.CurrencySymbol
    Me.NumberOfDecimals = numberOfDecimals
  End Sub

  <DontSerializeDefaultValue>
  Public Property NumberOfDecimals As Integer

  Property CurrencySymbol As String

  Public Shared Function GetDisplayFormat(decimals As Integer, symbol As String) As String
    ' The culture's NumberFormatInfo is cloned so the symbol and digits are set on a writable copy
    ' without touching the thread's culture.
    Dim format As NumberFormatInfo = DirectCast(CurrentThread.CurrentCulture.NumberFormat.Clone, NumberFormatInfo)
    format.CurrencySymbol = symbol
    format.CurrencyDecimalDigits = decimals
    Return format.DisplayCurrencyPattern
  End Function

#Region "IFormat"

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    Return GetDisplayFormat(NumberOfDecimals, CurrencySymbol)
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    Return New ColumnFormatWeb With {.ColumnFormatType = ColumnFormatType.Currency,
                                     .NumberDecimalDigits = NumberOfDecimals,
                                     .CurrencySymbol = CurrencySymbol}
  End Function

  Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    ' Reuses NumberFormat's Excel mask with separators and appends the symbol in Excel's [$...]
    ' form, so 2 decimals and "€" give "#,##0.00 [$€]".
    Dim number As New NumberFormat(NumberOfDecimals) With {.ShowThousandsSeparator = True}
    Dim currency As String = "$"
    currency = $"[${CurrencySymbol}]"
    Return $"{number.ToExcelFormat} {currency}"
  End Function

  Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    Dim d As Dictionary(Of String, Object) = "currency".ToDxFormat(NumberOfDecimals)
    Dim isoCurrencySymbol As String = IsoCurrencySymbolFromCurrencySymbol(CurrencySymbol)
    d.Add("currency", isoCurrencySymbol.IfIsNull("EUR"))
    Return d
  End Function

  Public Shared Function IsoCurrencySymbolFromCurrencySymbol(currencySymbol As String) As String
    If currencySymbol.IsNullOrEmpty Then Return Nothing
    Dim allCultures() As CultureInfo = CultureInfo.GetCultures(CultureTypes.AllCultures)
    ' Sorting a Boolean key in descending order puts cultures matching the current culture first,
    ' so its region wins when several regions share one symbol.
    Dim orderedLocalesFirst As List(Of CultureInfo) = allCultures.OrderByDescending(Function(c) c.Name.EsEquivalente(CurrentThread.CurrentCulture.Name)).ToList
    For Each item As CultureInfo In orderedLocalesFirst
      Try
        ' RegionInfo can throw for culture names that name no region, such as the invariant
        ' culture, and the empty Catch skips those.
        Dim regionInfor As New RegionInfo(item.Name)
        If regionInfor.CurrencySymbol = currencySymbol Then Return regionInfor.ISOCurrencySymbol
      Catch ex As Exception
      End Try
    Next
    ' When no region uses the symbol, the symbol itself comes back, so callers may receive a value
    ' that is not an ISO code.
    Return currencySymbol
  End Function

#End Region

End Class
