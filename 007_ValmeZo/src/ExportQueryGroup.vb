' A named container of export items that can hold queries or further groups, starting with an
' empty list.
Imports Sydadex.Sql

<SDL("EXPORT GROUP")>
Public Class ExportQueryGroup
    Implements IExportQueryBase
    Implements IContainer(Of IExportQueryBase)
    Implements INamed

    Public Property Name As String Implements IExportQueryBase.Name, INamed.Name
    Public Property Items As IEnumerable(Of IExportQueryBase) Implements IContainer(Of IExportQueryBase).Items

    Public Sub New()
        Items = New List(Of IExportQueryBase)
    End Sub

End Class
