' Produces a one-row table with the HTTP status of a URL. When a data query is set, it delegates
' to ConcatenateTables instead.
Imports Sydadex.Sql

<Sydadex.Sql.NameAttribute("Sydadex$HttpStatusCode")>
Public Class StatusCodeSydadexView
    Inherits DataTableCronoView
    Implements IHasDataProperty

    Public Property Location As String
    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism

    Public Sub New()

    End Sub

    Public Sub New(original As StatusCodeSydadexView, row As DataRow)
        MyBase.New()
        ' A Location column in the row overrides the original's value. Without one, the original's
        ' Location is kept.
        Me.Location = GetValueIfExistsColumn(Of String)(row, "Location", original.Location)
    End Sub

    Public Overrides Function Table(context As ISharedContext) As DataTable

        If Me.Data IsNot Nothing Then
            Return Me.ConcatenateTables(context)
        End If

        context.Logger.WriteLine(String.Format(ValmeZo.Language.Literals.DownloadingParameter, Me.Location))

        Dim rows = New List(Of Dictionary(Of String, Object))

        Dim newRow As Object = Nothing

        ' The row holds Location, the code as an integer, the code's ToString text and the local
        ' time under the key "Datetime", which comes from NameOf.
        Dim code = Me.Location.ToUri().StatusCode()

        newRow = New Dictionary(Of String, Object) From {
               {NameOf(Me.Location), Me.Location},
               {"StatusCode", CInt(code)},
               {"Status", code.ToString()},
               {NameOf(Datetime), DateTime.Now}
        }

        rows.Add(newRow)

        Return rows.ToDataTable(columns:=Nothing)

    End Function

End Class
