' Base for the tables and views listed from a project file, each of which also serves as an
' ITableModel for diagrams. The project catalogs holding a table of the same name are found on
' first read and cached until ForgetCatalogReferences clears them. TargetTableName falls back to
' the statement's name. Joins and columns start empty.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A table or a view of the project, as a model the diagrams can show, with the project catalogs
''' that use it.
''' </summary>
Public MustInherit Class TableOrViewStatementInfo
    Inherits StatementInfo
    Implements ITableModel

    Public Sub New(file As SydadexFile, instruccion As IStatement)
        MyBase.New(file, instruccion)
    End Sub

    Private _CatalogsWithReference As List(Of ICommonCatalog)

    ''' <summary>
    ''' The project catalogs with a table of this name. Kept until ForgetCatalogReferences.
    ''' </summary>
    Public ReadOnly Property CatalogsWithReference As IEnumerable(Of ICommonCatalog)
        Get
            If _CatalogsWithReference Is Nothing Then
                ' Built on first read and kept; catalogs added or changed later are not seen until
                ' ForgetCatalogReferences clears the cache.
                _CatalogsWithReference = Project.Catalogs.EmptyIfNull.
                    Where(Function(cat) cat.Tables.EmptyIfNull.Any(Function(t) t.TableName.EsEquivalente(Name))).ToList
            End If
            Return _CatalogsWithReference
        End Get
    End Property

    Public ReadOnly Property CatalogsWithReferenceCount As Integer
        Get
            ' Reading the count also fills the cache if it is still empty.
            Return CatalogsWithReference.Count
        End Get
    End Property

    Public Sub ForgetCatalogReferences()
        _CatalogsWithReference = Nothing
    End Sub

#Region "ITableModel"
    Public Property SourceName As String Implements ITableModel.SourceName

    Private _TargetTableName As String
    Public Property TargetTableName As String Implements ITableModel.TargetTableName
        Get
            ' Until a value is set it follows Name; setting Nothing makes it follow Name again.
            Return If(_TargetTableName, Name)
        End Get
        Set(value As String)
            _TargetTableName = value
        End Set
    End Property

    Public ReadOnly Property Identifier As IIdentifier Implements ITableModel.Identifier
        Get
            Return MainIdentifier
        End Get
    End Property

    Public ReadOnly Property Joins As IEnumerable(Of IJoinModel) Implements ITableModel.Joins
        Get
            ' Each read returns a new empty array, so a diagram never sees joins for these models.
            Return New IJoinModel() {}
        End Get
    End Property

    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so callers can enumerate it before anything is
    ''' assigned.
    ''' </summary>
    Public Property Columns As IEnumerable(Of ICommonTableColumn) = New ICommonTableColumn() {} Implements ITableModel.Columns
#End Region
End Class
