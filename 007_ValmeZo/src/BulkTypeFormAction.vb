' Pulls workspaces, forms, form fields and per-form responses from Typeform with the given token
' into one DataSet named "typeform", then bulk-loads it through Connection. Invoke checks the
' connection before any Typeform data is fetched.
Imports Sydadex.Sql

<SDL("BULK TYPE FORM")>
<Category("Bulk")>
Public Class BulkTypeFormAction
    Inherits EngineAction

    Public Property Token As String
    Public Property Connection As IDataSource

    Private Const SchemaName As String = "typeform"

    Public Overrides Sub Invoke(engine As EngineContext)
        Connection.CheckConnection
        Dim DS = FullDataset()
        ' BulkDataset drops and recreates every table of the data set (the Drop mode).
        Connection.BulkDataset(DS)
    End Sub

    Public Function FullDataset() As DataSet
        Dim TF As New Typeform(Token)
        Dim DS As New DataSet
        DS.DataSetName = SchemaName
        DS.ImportDataTable(TF.Workspaces.ToDataTable("Workspaces"))
        Dim FS = TF.Forms
        DS.ImportDataTable(FS.ToDataTable("Forms"))
        ' Fields of all forms are flattened into a single "Fields" table rather than one table per
        ' form.
        Dim FIELDS = FS.SelectMany(Function(f) f.Fields).ToList
        DS.ImportDataTable(FIELDS.ToDataTable("Fields"))
        For Each f As TypeformForm In FS
            Dim R = f.ResponsesDataTable()
            ' Each form contributes its own responses table, but only when it has rows, so forms
            ' without answers create no table.
            If R.DataRows.Any Then DS.ImportDataTable(R)
        Next
        Return DS
    End Function

End Class
