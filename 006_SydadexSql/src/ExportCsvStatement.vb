''' <summary>
''' Holds an EXPORT CSV instruction made of a target file, an optional option list and a query.
''' RenreVoCode rebuilds the source form as EXPORT CSV 'file' [WITH options] AS, with the query's
''' code on the following line. Separator reads from the same option list.
''' </summary>
Public Class ExportCsvStatement
    Inherits ExportStatement

    Public ReadOnly Property File As String

    Public Property Query As IQueryStatement

    Friend ReadOnly Property Options As ParameterOptionList

    Friend Sub New(file As StringValue, options As ParameterOptionList, query As IQueryStatement)
        MyBase.New(InstructionType.Csv)
        Me._File = file.Text
        Me._Options = options
        Me.Query = query
    End Sub

    Friend Overrides Function RenreVoCode(Config As Config) As SqlString
        Dim res As New System.Text.StringBuilder

        res.Append($"EXPORT CSV {(File.EntrecomillaSimple)}")
        ' The WITH clause is left out entirely when no option list was parsed.
        If Me.Options IsNot Nothing Then
            res.Append($" WITH {Options.Code(Config)}")
        End If
        res.AppendLine(" AS")
        res.AppendLine(Me.Query.Code(Config))

        Return res.ToString()
    End Function

    ''' <summary>
    ''' Default=','
    ''' </summary>
    Public ReadOnly Property Separator As Char
        Get
            ' A missing option list or a missing or empty "Separator" value falls back to a comma.
            ' Otherwise only the first character is kept, so ";;" gives ';'.
            Dim r = Me.Options?.GetOption(Of String)("Separator")
            If r.IsNullOrEmpty Then
                Return ","c
            End If
            Return r.First()
        End Get
    End Property

End Class 'ExportCsvStatement
