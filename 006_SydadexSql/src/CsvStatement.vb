' Models a CSV statement holding a file path, optional options and a query, and renders it back as
' CSV text with an optional WITH clause, AS, and then the query's own code. The separator is read
' from the options.
Imports System.Text

Public Class CsvStatement
    Inherits ActionStatement
    ''' <summary>
    ''' Ruta del archivo Csv
    ''' </summary>
    Public ReadOnly Property File As String
    Public Property Query As IQueryStatement
    ''' <summary>
    ''' Opciones
    ''' </summary>
    Friend ReadOnly Property Options As ParameterOptionList

    Friend Sub New([file] As StringValue, options As ParameterOptionList, query As IQueryStatement)
        MyBase.New(InstructionType.Csv)
        _File = [file].Text
        _Options = options
        Me.Query = query
    End Sub

    ''' <summary>
    ''' Parts are appended in order: the quoted path, then WITH only when options exist, then AS and
    ''' the query on its own line.
    ''' </summary>
    Friend Overrides Function RenreVoCode(Config As Config) As SqlString
        Dim b As New StringBuilder
        b.Append($"CSV {File.EntrecomillaSimple()}")
        If Options IsNot Nothing Then
            b.Append($" WITH {Options.Code(Config)}")
        End If
        b.AppendLine($" AS")
        b.AppendLine($"{Query.Code(Config)}")
        Return b.ToString
    End Function

    ''' <summary>
    ''' Separador.
    ''' </summary>
    Public ReadOnly Property Separator As Char
        Get
            ' With no options or an empty value, a comma is used; otherwise only the first
            ' character counts, so ";x" gives ';'.
            Dim sep = Me.Options?.GetOption(Of String)("Separator")
            If sep.IsNullOrEmpty Then
                Return CChar(",")
            End If
            Return sep.First
        End Get
    End Property

End Class
