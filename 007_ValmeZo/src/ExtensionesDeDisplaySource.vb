' Builds chart or table displays from display sources and picks columns for sorting and for
' dimensions. GetDisplay chooses a chart when the panel type is a chart type and a table
' otherwise. OpenPreview renders that display through the Markdown transform, writes the HTML to a
' temporary file and starts it. The column helpers filter IDisplayColumn sequences for sort order,
' usable dimensions and non-measure columns.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeDisplaySource
  <Extension()>
  Public Function GetDisplay(source As IDisplaySource, opt As MarkdownOptions, engine As EngineContext) As IDisplay
    ' The CType gives both branches of If the same IDisplay type.
    Return If(source.Appearance.PanelType.EsGrafico, New DevExpressChart(source, opt, engine), CType(New DevExpressTable(source, opt, engine), IDisplay))
  End Function

  <Extension()>
  Public Function SortingColumns(columns As IEnumerable(Of IDisplayColumn)) As IEnumerable(Of IDisplayColumn)
    ' Columns with a negative SortIndex or no sort mode (None) are left out, as are disabled QueryColumns. The
    ' rest are ordered by SortIndex ascending.
    Return columns.Where(Function(c) c.SortIndex >= 0 AndAlso c.SortMode <> OrderMode.None AndAlso (Not TypeOf c Is QueryColumn OrElse CType(c, QueryColumn).IsEnabled)).OrderBy(Function(c) c.SortIndex)
  End Function

  <Extension()>
  Public Function FirstEffectiveDimension(columns As IEnumerable(Of IDisplayColumn), argumentsSwapped As Boolean) As IDisplayColumn
    Dim dimensions = columns.UsableDimensions
    ' The second usable dimension is picked only when arguments are swapped and at least two
    ' exist. With one, the first is returned even when swapped, and with none the result is
    ' Nothing.
    If argumentsSwapped And dimensions.Count > 1 Then
      Return dimensions.ElementAt(1)
    Else
      Return dimensions.FirstOrDefault
    End If
  End Function

  <Extension()>
  Public Function UsableDimensions(columns As IEnumerable(Of IDisplayColumn)) As IEnumerable(Of IDisplayColumn)
    ' ToList lets Count and ElementAt in FirstEffectiveDimension run over a fixed list instead of
    ' filtering again.
    Return columns.Where(Function(c) c.IsUsable).ToList
  End Function

  <Extension()>
  Public Function Dimensions(columns As IEnumerable(Of IDisplayColumn)) As IEnumerable(Of IDisplayColumn)
    If TypeOf columns Is QueryColumnCollection Then
      ' A QueryColumnCollection supplies its own Dimensiones; any other sequence counts every
      ' non-measure column as a dimension.
      Return DirectCast(columns, QueryColumnCollection).Dimensiones
    Else
      Return columns.Where(Function(col) Not col.IsMeasure)
    End If
  End Function

  <Extension()>
  Public Sub OpenPreview(displaySource As IDisplaySource, options As MarkdownOptions, engine As EngineContext, Optional fileName As String = Nothing)
    ' Without a fileName, the source's hash code becomes the name, and Combine then adds the .html
    ' extension.
    fileName.SetIfNull(Function() displaySource.GetHashCode)

    Dim html = ExtensionesDeLocation.NiceMarkdownTransform(displaySource.GetDisplay(options, engine)).ToXml

    With ExtensionesDeDirectoryInfo.Combine(SydadexDirectories.TempDirectory, fileName, FileExtensions.html)
      .WriteText(html)
      .Start()
    End With
  End Sub

End Module
