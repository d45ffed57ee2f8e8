' Renders an OPENROWSET result set from a list of named assignments, with a default alias of "a".
' DataFile and FormatFile are read from the assignments as string values. For SQL output they are
' placed first, as BULK and FORMATFILE items, ahead of the remaining assignments.
Imports System.Text

Class OpenRowsetResultSet
    Inherits ResultSet
    Private ReadOnly AssignmentList As AssignmentList
    Public Sub New(assignments As AssignmentList)
        AssignmentList = assignments
    End Sub
    Friend Overrides Function Code(config As Config) As SqlString
        Dim aux As New StringBuilder
        aux.AppendLine("OPENROWSET(")
        If config.IsSql Then
            ' For SQL output both files must be given as string assignments; otherwise a
            ' SydadexException is raised before anything is built.
            If DataFile Is Nothing Then Throw New SydadexException($"Es necesario  especificar el fichero de datos ({NameOf(DataFile)})")
            If FormatFile Is Nothing Then Throw New SydadexException($"Es necesario  especificar el fichero de datos ({NameOf(FormatFile)})")

            Dim ens As New List(Of String)
            ens.Add($"BULK '{DataFile}'")
            ens.Add($"FORMATFILE = '{FormatFile}'")

            ' Names are compared upper-cased, so spellings such as datafile are also left out. For
            ' example, DataFile, FormatFile and FirstRow assignments yield BULK, then FORMATFILE,
            ' then FirstRow's code, all joined by JoinCommaLines.
            For Each en In AssignmentList.Items
                If Not en.Name().ToUpper.IsIn({NameOf(DataFile).ToUpper, NameOf(FormatFile).ToUpper}) Then
                    ens.Add(en.Code(config).TrimCrLf)
                End If
            Next

            aux.AppendLine(ens.JoinCommaLines.Tabulado())
        Else
            ' Other targets emit the assignment list's own code unchanged inside the parentheses.
            aux.Append(AssignmentList.Code(config).Tabulado)

        End If

        aux.Append(")")
        Return aux.ToString

    End Function

    Public ReadOnly Property DataFile As String
        Get
            ' Gives Nothing when the assignment is absent or its value is not a StringValue.
            Return CType(AssignmentList.GetValue(NameOf(DataFile))?.TryCast(Of StringValue)?.Value, String)
        End Get
    End Property

    Public ReadOnly Property FormatFile As String
        Get
            Return CType(AssignmentList.GetValue(NameOf(FormatFile))?.TryCast(Of StringValue)?.Value, String)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultTableAlias As String
        Get
            Return "a"
        End Get
    End Property

End Class
