Imports System.ComponentModel
Imports Sydadex.Sql

Public Class CreateOrTableTableInformation
    Public Property CreateOrTableTableType As CreateOrTableTableType
    Public Property Table As IIdentifier
    Friend ReadOnly Columns As IEnumerable(Of IColumn)

    Public Sub New(type As CreateOrTableTableType, table As IIdentifier, query As ICronoConsulta)
        Me.CreateOrTableTableType = type
        Me.Table = table
        ' Columns is Nothing when query is Nothing, and callers wrap it in EmptyIfNull.
        Me.Columns = query?.Columns.Cast(Of IColumn)()
    End Sub

End Class
Public Enum CreateOrTableTableType
    ''' <summary>
    ''' The Description text is written verbatim as the start of the CREATE statement.
    ''' </summary>
    <Description("CREATE OR REPLACE TABLE")> CreateOrReplace
    <Description("CREATE OR REPLACE TABLE IF NOT EXISTS")> CreateIfNotExists
    <Description("CREATE OR REPLACE TABLE IF NOT EXISTS")> CreateIfNeeded
End Enum
