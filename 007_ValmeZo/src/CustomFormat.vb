' Holds a free-form, serializable format string that is passed unchanged to the display and Excel
' targets and to the Dx conversion, while the web target gets a default ColumnFormatWeb.
Imports Sydadex.Sql
' <summary>
' Clase de formato personalizado que es serializable
' </summary>
<SDL("CUSTOM FORMAT")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.Custom))>
Public Class CustomFormat
  Implements IFormat

  Public Sub New()
  End Sub

  Public Property StringFormat As String

#Region "IFormat"

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    Return StringFormat
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    Return New ColumnFormatWeb
  End Function

  Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    ' Nothing is translated here, so StringFormat must already be a valid Excel mask.
    Return StringFormat
  End Function

  Public Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    Return StringFormat.ToDxFormat(-1)
  End Function

#End Region

End Class
