' Provides the plain, serializable column format, whose only setting, FormatType, chooses between
' text without format, hyperlinks and the default. Each IFormat method turns that setting into the
' format for one target.
Imports Sydadex.Sql
' <summary>
' Clase de formato básico que es serializable
' </summary>
<Description(GetType(Language.Literals), NameOf(Language.Literals.Basics))>
Public Class BasicFormat
  Implements IFormat

  ''' <summary>
  ''' Excel's built-in "General" number format, also returned by DurationFormat and ImageFormat.
  ''' </summary>
  Public Const ExcelGeneralFormat As String = "General"

  Public Sub New()
  End Sub

  <DontSerializeDefaultValue>
  <DefaultValue(BasicFormatTypes.Default)>
  Public Property FormatType As BasicFormatTypes

#Region "IFormat"

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    ' An empty string marks text without format, which sets it apart from the Nothing returned for
    ' every other FormatType.
    If FormatType = BasicFormatTypes.TextWithoutFormat Then Return String.Empty
    Return Nothing
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    If FormatType = BasicFormatTypes.Hyperlink Then
      Return New ColumnFormatWeb With {.ColumnFormatType = ColumnFormatType.Hyperlink}
    Else
      Return New ColumnFormatWeb With {.ColumnFormatType = ColumnFormatType.Text}
    End If
  End Function

  Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    Return ExcelGeneralFormat
  End Function

  Public Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    Return Nothing
  End Function

#End Region

End Class
