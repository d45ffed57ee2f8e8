' Exposes the current environment's replacements as a two-column key and value table, one row per
' replacement.
Imports Sydadex.Sql

<Name("Crono$Replacements")>
Friend Class ReplacementsCronoView : Inherits DataTableCronoView : Implements MetadataProjectCronoView : Implements StableCronoView
    Public Const ViewName As String = "crono.replacements"
    Public Const ReplacementKeyColumnName As String = "replacement_key"
    Public Const ReplacementValueColumnName As String = "replacement_value"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim result As New DataTable
            result.AddColumn(Of String)(ReplacementKeyColumnName)
            result.AddColumn(Of String)(ReplacementValueColumnName)

            Return result
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim result As DataTable = EmptyTable
        Dim engineContext As EngineContext = context.EngineContext

        ' With no engine context, environment or replacements, the loop runs zero times and only
        ' the empty columns are returned.
        For Each r As Replacement In (engineContext?.Environment?.Replacements).EmptyIfNull
            ' Trim removes every leading and trailing @ from the key, so @@region@ becomes region;
            ' the value is kept as it is.
            result.Rows.Add(r.Key.Trim("@"c), r.Value)
        Next

        Return result
    End Function
End Class
