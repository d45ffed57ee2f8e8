Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports Sydadex.Sql.CompilerServices
Imports System.IO

''' <summary>
''' CronoView que obtiene los Blobs (archivos) de un repositorio de GitHub, incluyendo información sobre el tamaño, el último commit, la fecha del último commit y las rutas asociadas.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "github.blobs".</remarks>
<Name("Github$Blobs")>
Public Class GithubBlobsCronoView
    Inherits GithubCronoView
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "github.blobs"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Indica si se debe utilizar el mirror local para obtener los Blobs (archivos).
    ''' </summary>
    Public Property UseMirror As Boolean

    ''' <summary>
    ''' Límite de Commits a procesar para obtener los Blobs (archivos).
    ''' </summary>
    Public Property Limit As Integer = Integer.MaxValue

    ''' <summary>
    ''' Fecha mínima para obtener los Blobs (archivos), en UTC.
    ''' </summary>
    Public Property Since As Date?

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds a view for one parameter row. Each setting is taken from the row when the row has
    ''' that column, otherwise it is inherited from the parent view.
    ''' </summary>
    Public Sub New(parent As GithubBlobsCronoView, row As DataRow)
        Me.RepositoryOwner = row.GetValueIfExistsColumn("RepositoryOwner", parent.RepositoryOwner)
        Me.RepositoryName = row.GetValueIfExistsColumn("RepositoryName", parent.RepositoryName)
        Me.Limit = row.GetValueIfExistsColumn("Limit", New Integer?(parent.Limit)).Value
        Me.Since = row.GetValueIfExistsColumn("Since", parent.Since)
        Me.UseMirror = row.GetValueIfExistsColumn("UseMirror", parent.UseMirror)
        Me.ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", parent.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
    End Sub

    ''' <summary>
    ''' Crea la tabla para los parámetros de CronoView que no están vacíos. Si la tabla es nula, se interpreta que todos los IndividualTable es la definitiva.
    ''' </summary>
    ''' <param name="context">Contexto de la ejecución del conjunto de CronoViews.</param>
    Public Overrides Function IndividualTable(context As TranspileContext) As DataTable
        Dim i As Integer = 0
        Dim path = $"{RepositoryOwner}/{RepositoryName}"
        Dim rows As New List(Of Dictionary(Of String, Object))
        ' Take caps the number of blobs read. The default Integer.MaxValue means there is no
        ' cap.
        For Each blob In GetBlobs(context.EngineContext).Take(Me.Limit)
            ' Reading stops at the first blob older than Since. Blobs that come after it in
            ' the sequence are never read, even if they are newer.
            If Me.Since IsNot Nothing AndAlso blob.LastCommitDate < Me.Since Then Exit For
            rows.Add(New Dictionary(Of String, Object) From {
                                {"RepositoryOwner", Me.RepositoryOwner},
                                {"RepositoryName", Me.RepositoryName},
                                {"Blob", blob.Blob},
                                {"Size", blob.Size},
                                {"LastCommit", blob.LastCommit},
                                {"LastCommitDate", blob.LastCommitDate},
                                {"LastName", blob.LastName},
                                {"LastPath", blob.LastPath}
                                })
            ' Progress is written at every 50th row, e.g. after rows 50 and 100, together with
            ' the current blob's commit date.
            i += 1
            If i Mod 50 = 0 Then
                context.EngineContext?.WriteText(String.Format(Literals.ReadParameterBlobsOfParameter, i, $"{path} ({blob.LastCommitDate})"))
            End If
        Next
        ' The final count is always written, including 0 when no rows were read.
        context.EngineContext?.WriteText(String.Format(Literals.ReadParameterBlobsOfParameter, i, path))
        Return rows.ToDataTable
    End Function

    Private Function GetBlobs(context As EngineContext) As IEnumerable(Of CronodoroBlob)
        Dim repo = Repository()
        ' Only the mirror path is supported. Without UseMirror the call throws, so
        ' IndividualTable fails before adding any row.
        If Me.UseMirror Then
            Return repo.GetUpdatedBareRepository(context).AllRepositoryBlobs
        Else
            Throw New NotImplementedException(Literals.ThisViewCanOnlyBeUsedWithTheUseMirrorYesOption)
        End If
    End Function

End Class
