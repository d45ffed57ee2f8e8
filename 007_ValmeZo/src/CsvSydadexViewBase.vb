' Supplies the raw CSV text that derived views parse: inline Data wins, otherwise Location is
' resolved against the shared context, read, logged and optionally cut to Limit lines.
Imports Sydadex.Sql

Public MustInherit Class CsvSydadexViewBase
    Inherits DataTableCronoView
    Implements EtlSydadexView

    <Index(0), ObsoleteName("filename")>
    Public Property Location As String


    Public Property Data As String

    Public Property Limit As Integer?

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Function CSV(context As ISharedContext) As String
        ' Inline Data is returned as is, with no logging and no Limit applied.
        If Me.Data IsNot Nothing Then
            Return Me.Data
        End If

        If Me.Location Is Nothing Then
            Throw New SydadexException(String.Format(Language.Literals.TheFunctionParameterRequiresTheArgumentParameterOrParameter, Me.GetType.GetName, "Location", "Data"))
        End If

        Dim value = Me.Location?.Replace(context)
        Dim sourceLocation = ExtensionesDeString.GetFileLocation(Me, value, context)

        If sourceLocation Is Nothing Then
            Throw New SydadexException(String.Format(Language.Literals.ParameterBetweenQuotesIsNotAValidLocation, value))
        End If

        Dim text = sourceLocation.ReadAllText

        Dim message = New ContentLogMessage(String.Format(Language.Literals.ReadingParameter, sourceLocation.Localizator)) With {.Source = sourceLocation}
        message.SetContent(text, MimeType.Csv)
        context.Logger.WriteLine(message)

        ' Limit counts raw lines, header included, and runs after logging, so the log holds the
        ' whole file; Limit 3 with a header line leaves two data lines.
        If Me.Limit.HasValue Then
            text = text.Lines.Take(Me.Limit.Value).JoinLines
        End If

        Return text

    End Function

End Class
