' Report definition whose derived properties strip order prefixes: NameWithoutOrderString from
' Name, and RelativePath from this object's Path segments and name.
Imports Sydadex.Sql

Public Class QueryReportDefinition
    Implements IQueryReportDefinition
    Public Property Guid As String Implements IQueryReportDefinition.Guid
    Public Property InvariantAddress As IFileLocation Implements IQueryReportDefinition.InvariantAddress
    Public Property FileName As String Implements IQueryReportDefinition.FileName
    Public Property Name As String Implements IQueryReportDefinition.Name
    Public ReadOnly Property NameWithoutOrderString As String Implements IQueryReportDefinition.NameWithoutOrderString
        Get
            Return Name.QuitarNomenclaturaDeOrden()
        End Get
    End Property
    Public ReadOnly Property RelativePath As String Implements IQueryReportDefinition.RelativePath
        Get
            ' Joins the stripped Path segments and the display name (Name or FileName) with
            ' slashes, or returns the stripped name alone when Path is empty.
            Return Me.SoftRelativePath()
        End Get
    End Property

    Public Property Path As IEnumerable(Of String) Implements IQueryReportDefinition.Path
End Class
