' Marks image columns with a serializable format that needs no settings: no display string,
' Excel's General format and a default web format.
Imports Sydadex.Sql
' <summary>
' Clase de formato de imagen que es serializable
' </summary>
<SDL("IMAGE FORMAT")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.Image))>
Public Class ImageFormat
  Implements IFormat

  Public Sub New()
  End Sub

#Region "IFormat"

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    ' Returns Nothing rather than the empty string that BasicFormat uses for text without format.
    Return Nothing
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    Return New ColumnFormatWeb
  End Function

  Public Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    Return BasicFormat.ExcelGeneralFormat
  End Function

  Public Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    Throw New NotImplementedException()
  End Function

#End Region

End Class
