' Defines the fixed, serializable format for duration columns: a TimeSpan-style pattern for
' display, Excel's General format for export and a default web format.
Imports Sydadex.Sql
' <summary>
' Clase de formato de duración que es serializable
' </summary>
<SDL("DURATION FORMAT")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.Duration))>
Public Class DurationFormat
  Implements IFormat

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Quoted separators are literal, so one day, 2 hours, 3 minutes and 4 seconds shows as
  ''' "1.02:03:04".
  ''' </summary>
  Public Const StringFormat As String = "d'.'hh':'mm':'ss"

#Region "IFormat"

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    Return StringFormat
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    Return New ColumnFormatWeb
  End Function

  Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    Return BasicFormat.ExcelGeneralFormat
  End Function

  Public Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    Throw New NotImplementedException()
  End Function

#End Region

End Class
