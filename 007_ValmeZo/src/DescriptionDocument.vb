Imports Sydadex.Sql

Public Class DescriptionDocument
    Public ReadOnly Property Sections As IReadOnlyDictionary(Of String, DescriptionSection)

    Private Sub New(sections As IReadOnlyDictionary(Of String, DescriptionSection))
        Me._Sections = sections
    End Sub

    ' Devuelve la sección por su clave, o Nothing si no existe. La búsqueda no
    ' distingue mayúsculas y minúsculas (el diccionario se construye con
    ' StringComparer.OrdinalIgnoreCase).
    Public Function Section(key As String) As DescriptionSection
        Dim result As DescriptionSection = Nothing
        If Not Sections.TryGetValue(key, result) Then Return Nothing
        Return result
    End Function

    ' Parsea un documento en formato Markdown y, si presenta, omite su
    ' front matter YAML (líneas iniciales entre dos "---").
    Public Shared Function Parse(markdown As String) As DescriptionDocument
        'Los comentarios HTML <!-- ... --> pueden contener marcadores de
        'sección ("## ") sin valor documental; se suprimen antes de procesar.
        Dim lines = System.Text.RegularExpressions.Regex.Replace(markdown, "<!--.*?-->", "", System.Text.RegularExpressions.RegexOptions.Singleline).Lines.ToList

        'Front matter YAML: si las primeras líneas son un bloque delimitado
        'por "---", se omiten del análisis de secciones.
        Dim start = 0
        If lines.Count > 0 AndAlso lines(0).Trim = "---" Then
            ' The search starts at 1 so the opening "---" isn't taken as the closing one.
            Dim closing = lines.FindIndex(1, Function(l) l.Trim = "---")
            If closing < 0 Then Throw New FormatException(Language.Literals.TheFrontMatterIsNotClosedWithThreeDashesBetweenQuotes)
            start = closing + 1
        End If

        Dim sections As New Dictionary(Of String, DescriptionSection)(System.StringComparer.OrdinalIgnoreCase)
        Dim currentSession As String = Nothing
        Dim currentLines As New List(Of String)
        Dim currentItems As New Dictionary(Of String, String)(System.StringComparer.OrdinalIgnoreCase)
        Dim currentItemKeys As New List(Of String)

        ' The lambda captures the variables, so it sees the collections current at each call.
        Dim closeSection = Sub()
                               If currentSession IsNot Nothing Then
                                   ' Duplicate section names are rejected regardless of case. The
                                   ' check runs when a section closes.
                                   If sections.ContainsKey(currentSession) Then Throw New FormatException(String.Format(Language.Literals.RepeatedSectionColonParameter, currentSession))
                                   sections.Add(currentSession, New DescriptionSection(currentSession, currentLines.Join(vbLf).Trim, currentItems, currentItemKeys))
                               End If
                           End Sub

        For Each line In lines.Skip(start)
            If line.StartsWith("## ") Then
                closeSection()
                currentSession = line.Substring(3).Trim
                ' Fresh collections are needed because the closed section keeps references to the
                ' previous ones.
                currentLines = New List(Of String)
                currentItems = New Dictionary(Of String, String)(System.StringComparer.OrdinalIgnoreCase)
                currentItemKeys = New List(Of String)

            ElseIf currentSession Is Nothing Then
                ' Only blank lines may come before the first "## " header.
                If Not line.Trim = "" Then Throw New FormatException(String.Format(Language.Literals.TextOutsideASectionColonParameter, line))

            ElseIf line.StartsWith("- ") Then
                'La clave es la parte comprendida entre el guion y el separador ": "
                Dim separator = line.IndexOf(": ")
                If separator < 0 Then Throw New FormatException(String.Format(Language.Literals.QuotesDashKeyColonDescriptionWasExpectedInTheSectionParameterColonParameter, currentSession, line))
                Dim key = line.Substring(2, separator - 2).Trim
                If currentItems.ContainsKey(key) Then Throw New FormatException(String.Format(Language.Literals.RepeatedKeyInTheSectionParameterColonParameter, currentSession, key))
                currentItems.Add(key, line.Substring(separator + 2).Trim)
                currentItemKeys.Add(key)

            Else
                ' Other lines, including "###" headers, become description text. Inner blank lines
                ' survive the final Trim.
                currentLines.Add(line.Trim)
            End If
        Next

        ' The last section has no following header, so it is closed here.
        closeSection()

        Return New DescriptionDocument(sections)
    End Function
End Class
