Imports Sydadex.Sql

Friend Class HeaderParser
    ''' <summary>
    ''' A header line ending in one of these characters opens a block that spans the following
    ''' lines.
    ''' </summary>
    Const LineContinuationCharacters = "(,+-/*`" 'Caracteres que se esperar que la línea o bloque continue en la línea siguiente 

    ''' <summary>
    ''' Returns an empty dictionary for a null or empty header. A later declaration of a name
    ''' replaces an earlier one.
    ''' </summary>
    Friend Shared Function Parse(ByVal header As String) As StringDictionary(Of IExpression)
        Dim result As New StringDictionary(Of IExpression)
        If header.IsNullOrEmpty Then Return result

        'Se recorre el header como un FBM, cada vez que se encuentra una declaración reconocible se le añade al diccionario
        'Si la declaración está continuada en líneas siguientes no se crea la declaración hasta que no se completa el bloque
        Dim Composing As Text.StringBuilder = Nothing
        Dim ComposingCharacter = String.Empty
        Dim ComposingLimit = 0
        ' The queue lets the loop look ahead at unread lines without consuming them.
        Dim PendingLines As New Queue(Of String)(header.Lines)
        Do While PendingLines.Count <> 0
            Dim Line = PendingLines.Dequeue
            Dim CheckingLine = Line.TrimAllWhitespace
            ' Blank lines and "--" comment lines are skipped entirely, even inside a block, so
            ' they never reach the composed text.
            If Not CheckingLine.IsNullOrEmpty AndAlso Not CheckingLine.StartsWith("--") Then
                ' Blocks don't nest: while composing, a continuation character at a line end opens
                ' nothing new.
                If Composing Is Nothing AndAlso LastCharacter(Line).IsContainedIn(LineContinuationCharacters) Then
                    'Esta línea debe ser continuada
                    ComposingCharacter = LastCharacter(Line)
                    ' The opening line's indentation is the limit used to decide where the block
                    ' ends.
                    ComposingLimit = Line.Identation.Length
                    Composing = New Text.StringBuilder
                    Composing.AppendLine(Line)
                ElseIf Composing IsNot Nothing Then
                    'Componiendo un bloque
                    Composing.AppendLine(Line)
                    ' FirstOrDefault peeks without dequeuing. Comment lines count as non-empty
                    ' here.
                    Dim NextNotEmptyLine As String = PendingLines.FirstOrDefault(Function(l) Not String.IsNullOrWhiteSpace(l))
                    If ComposingCharacter = "`" Then
                        'El bloque finaliza cuando otra línea comienza con el mismo carácter
                        If FirstCharacter(Line) = ComposingCharacter Then
                            ' Replacing Line with the whole block lets the shared AddAssignments
                            ' call below parse it as one declaration.
                            Line = Composing.ToString
                            Composing = Nothing
                        End If
                    ElseIf FirstVisibleChar(Line) = ")" AndAlso Line.Identation.Length = ComposingLimit Then
                        'El bloque finaliza cuando otra línea finaliza con ) con la misma identación que la que lo inició
                        Line = Composing.ToString
                        Composing = Nothing
                    ElseIf NextNotEmptyLine IsNot Nothing AndAlso FirstVisibleChar(NextNotEmptyLine) <> ")" AndAlso NextNotEmptyLine.Identation.Length <= ComposingLimit Then
                        'El bloque finaliza cuando la siguiente línea no vacía no inicia con ) y tiene la misma o menor identación que la que lo inició
                        Line = Composing.ToString
                        Composing = Nothing
                    End If
                End If

                If Composing Is Nothing Then
                    AddAssignments(result, Line)
                End If
            End If
        Loop

        'Si se finaliza el encabezado estando compuesto un bloque se añade lo que hay.
        If Composing IsNot Nothing Then AddAssignments(result, Composing.ToString)

        Return result
    End Function

    Private Shared Sub AddAssignments(dic As StringDictionary(Of IExpression), code As String)
        For Each kvp In code.ReadExpressionDictionaryHeader
            dic.AddOrUpdate(kvp.Key, kvp.Value)
        Next
    End Sub
End Class
