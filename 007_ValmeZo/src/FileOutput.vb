' Exports queries to a file in two phases. FileTarget yields one task per query, and each task
' appends that query's table to a shared DataSet. A final task passes that DataSet to the
' subclass's SaveDataset. The read tasks must run before the save task, or the file will lack
' their data. JsonFileTarget writes the DataSet to a temporary JSON file, copies its bytes to the
' configured location and deletes the temporary file.
Imports Sydadex.Sql

Public MustInherit Class FileTarget
    Inherits ExportTarget

    Private _Location As IFileLocation
    ''' <summary>
    ''' Shared by all actions from CreateActions: each read task adds a table here, and the save
    ''' task writes the accumulated set.
    ''' </summary>
    Friend Data As DataSet = New DataSet

    Public MustOverride Sub SaveDataset(ds As DataSet)

    Public MustOverride Function SaveActionDescription() As String

    Public Overrides ReadOnly Property Name As String
        Get
            Return Location?.Localizator
        End Get
    End Property

    Public Property Location As IFileLocation
        Get
            Return _Location
        End Get
        Set(value As IFileLocation)
            _Location = value
        End Set
    End Property

    Private Sub ReadData(source As ExportSource, query As ExportQuery, engine As EngineContext)
        Data.ImportDataTable(query.Table(source))
    End Sub

    Public Overrides Iterator Function CreateActions(source As ExportSource) As IEnumerable(Of EngineAction)
        ' Because this is an iterator, the check runs when enumeration starts, not when
        ' CreateActions is called.
        If Me.Location Is Nothing Then
            Throw New NullReferenceException(Language.Literals.DestinationLocationNotSet)
        End If
        For Each query In source.AllQueries
            ' Each lambda captures q, the query of its own iteration.
            Dim q = query
            Yield New TaskAction(Sub(e) ReadData(source, q, e), String.Format(Language.Literals.ReadDataParameterBetweenParentheses, q.Name))
        Next
        Yield New TaskAction(Sub(e As EngineContext) SaveDataset(Data), SaveActionDescription)
    End Function

End Class
<SDL("JSON TARGET")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.JsonFile))>
Public Class JsonFileTarget
    Inherits FileTarget

    Public Overrides Sub SaveDataset(ds As DataSet)
        ' Writes through a temporary file, so Location only has to accept the finished bytes
        ' through WriteBytes.
        Dim tmp As IO.FileInfo = TempDirectory.GetTempFile(FileExtensions.json)
        ds.SaveJsonString(tmp)
        Location.WriteBytes(tmp.ReadAllBytes)
        tmp.DeleteIfExists
    End Sub

    Public Overrides Function SaveActionDescription() As String
        Return Language.Literals.SaveJsonFile
    End Function

    Public Sub New()
        'Esto está aquí porque en origen Cronodesigner no crea el enlace a la importación de RenreVo. Con esto fuerzo a que se cree.
    End Sub

End Class
