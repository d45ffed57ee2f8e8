' Describes a serializable date and time column format given by a .NET format string.
' KnownDateTimeFormats lists the strings on offer, and ExcelFormatMapping turns each of them into
' an Excel mask on export. The display and web targets receive the string as is. The Dx target
' only separates short dates from everything else.
Imports Sydadex.Sql
' <summary>
' Clase de formato de fecha que es serializable
' </summary>
<SDL("DATETIME FORMAT")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.DateAndTime))>
Public Class DateTimeFormat
  Implements IFormat

  ''' <summary>
  ''' Single letters are .NET standard date patterns, and the "%" in "%M" and "%d" forces the
  ''' one-letter custom month and day specifiers in place of the standard "M" and "d" patterns.
  ''' </summary>
  Public Shared ReadOnly KnownDateTimeFormats As IEnumerable(Of String) = New String() _
                                             {
                                               "d",
                                               "D",
                                               "f",
                                               "F",
                                               "g",
                                               "G",
                                               "t",
                                               "T",
                                               "M",
                                               "d-MMM-yyyy",
                                               "d-MMM-yy",
                                               "MMMMM",
                                               "MMM",
                                               "yyyy",
                                               "yy",
                                               "%M",
                                               "%d",
                                               "MMMMM yyyy",
                                               "MMM yyyy",
                                               "o",
                                               "u",
                                               "dd/MM/yyyy hh:mm:sszzz",
                                               "dd/MM/yyyy hh:mmzzz"
                                             }

  ''' <summary>
  ''' Keys are compared case-sensitively, so "d" and "D" map to different masks. Every entry of
  ''' KnownDateTimeFormats has a key here, and the "zzz" offset is dropped from the Excel masks.
  ''' </summary>
  Private Shared ReadOnly ExcelFormatMapping As New Dictionary(Of String, String) From {
    {"d", "m/d/yyyy"},
    {"D", "dddd, mmmm dd, yyyy"},
    {"f", "dddd, mmmm dd, yyyy h:mm"},
    {"F", "dddd, mmmm dd, yyyy h:mm:ss"},
    {"g", "m/d/yyyy h:mm"},
    {"G", "m/d/yyyy h:mm:ss"},
    {"t", "h:mm"},
    {"T", "h:mm:ss"},
    {"M", "mmmm dd"},
    {"d-MMM-yyyy", "d-mmm-yyyy"},
    {"d-MMM-yy", "d-mmm-yy"},
    {"MMMMM", "mmmmm"},
    {"MMM", "mmm"},
    {"yyyy", "yyyy"},
    {"yy", "yy"},
    {"%M", "m"},
    {"%d", "d"},
    {"MMMMM yyyy", "mmmm yyyy"},
    {"MMM yyyy", "mmm yyyy"},
    {"o", "yyyy-mm-ddThh:mm:ss.sss"},
    {"u", "yyyy-mm-dd hh:mm:ss"},
    {"dd/MM/yyyy hh:mm:sszzz", "dd/mm/yyyy hh:mm:ss"},
    {"dd/MM/yyyy hh:mmzzz", "dd/mm/yyyy hh:mm"}
  }

  Public Sub New()
  End Sub

  Public Property StringFormat As String

#Region "IFormat"

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    Return StringFormat
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    Return New ColumnFormatWeb With {.ColumnFormatType = ColumnFormatType.Date,
                                     .DateFormat = StringFormat}
  End Function

  Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    ' A known key such as "G" becomes "m/d/yyyy h:mm:ss", and any other string, such as "yyyy-MM",
    ' passes through untranslated. A Nothing StringFormat makes ContainsKey throw, because
    ' Dictionary rejects null keys.
    If ExcelFormatMapping.ContainsKey(StringFormat) Then
      Return ExcelFormatMapping(StringFormat)
    Else
      Return StringFormat
    End If
  End Function

  Public Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    ' Only the exact string "d" gives a short date, and every other value, Nothing included, gets
    ' date plus time.
    Return If(StringFormat = "d", "shortdate".ToDxFormat(-1), "shortDateShortTime".ToDxFormat(-1))
  End Function

#End Region

End Class
