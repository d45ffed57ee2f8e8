' A top-level container of export queries and groups that also acts as a data model with a fixed,
' upper-cased localized name. Its tables are the ExportQuery items among AllItems.
Imports Sydadex.Sql

<SDL("EXPORT SOURCE")>
Public Class ExportSource
    Implements IContainer(Of IExportQueryBase)
    Implements IDataModel
    Implements INamed

    Public Property Items As IEnumerable(Of IExportQueryBase) Implements IContainer(Of IExportQueryBase).Items

    Public ReadOnly Property Name As String Implements INamed.Name, IDataModel.Name
        Get
            Return ValmeZo.Language.Literals.Name.ToUpper
        End Get
    End Property

    Public Sub New()
        Items = New List(Of IExportQueryBase)
    End Sub

    Public Function AllQueries() As IEnumerable(Of ExportQuery)
        ' OfType keeps only ExportQuery instances, so groups never appear as tables.
        Return Me.AllItems.OfType(Of ExportQuery)
    End Function

    Public ReadOnly Property Tables As IEnumerable(Of ITableModel) Implements IDataModel.Tables
        Get
            Return AllQueries()
        End Get
    End Property

End Class
