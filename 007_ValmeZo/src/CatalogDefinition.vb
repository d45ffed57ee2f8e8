' Represents a catalog stored as a server file, exposing its Name and Guid through the catalog and
' source interfaces. Its Name and Guid come from one of two places: properties parsed out of the
' file's own text, or values copied from an existing catalog. Assigning Items re-parents each
' child catalog to this instance, so the tree can be walked upward. The directory constructor
' fills Items from the directory contents.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.High)>
Public Class CatalogDefinition
    Inherits ServerFileDefinition
    Implements ICatalogDefinition
    Implements ISource

    Private _Items As IEnumerable(Of ICatalogDefinition)

    Public Shadows Property Items As IEnumerable(Of ICatalogDefinition) Implements ICatalogDefinition.Items
        Get
            Return _Items
        End Get
        Set(ByVal value As IEnumerable(Of ICatalogDefinition))
            ' Each child must be a ServerFileDefinition, or the cast throws. A Nothing value sets
            ' no parents and is stored as Nothing.
            value.EmptyIfNull.ForEach(Sub(cat) CType(cat, ServerFileDefinition).Parent = Me)
            _Items = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal uri As Uri)
        Me.New(uri.ConvertTo(Of FileLocation))
    End Sub

    Public Sub New(ByVal dir As IDirectoryLocation)
        MyBase.New(dir)
        ' The base constructor must run before BuildItems, so that the location is already set
        ' when the children are built.
        Me.BuildItems(dir)
    End Sub

    Public Sub New(ByVal file As FileLocation)
        Me.New(file, True)
    End Sub

    Protected Sub New(ByVal file As FileLocation, ByVal readNameAndGuid As Boolean)
        MyBase.New(file)
        If readNameAndGuid Then RefreshNameAndGuid()
    End Sub

    Public Sub New(ByVal fileLocation As FileLocation, ByVal cat As ICommonCatalog)
        ' The file is read only when no catalog is given; otherwise the catalog's Guid and Name
        ' replace the values that would have been parsed.
        Me.New(fileLocation, cat Is Nothing)
        If cat IsNot Nothing Then
            Guid = cat.Guid
            MyBase.Name = cat.Name
        End If
    End Sub

    Private Sub RefreshNameAndGuid()
        ' If the text read comes back null or empty, Guid and Name keep their current values.
        Dim str = [Try](Function() Me.ReadAllText)
        If str.IsNotNullOrEmpty Then
            Me.Guid = str.TryReadProperty(Of String)(NameOf(Guid))
            MyBase.Name = str.TryReadProperty(Of String)(NameOf(Name))
        End If
    End Sub

    Private ReadOnly Property ICatalogDefinition_Localizator As String Implements ICatalogDefinition.Localizator
        Get
            Return Location?.Localizator
        End Get
    End Property

    ''' <summary>
    ''' Shadows the base Name so one property can satisfy both interfaces, while storage stays in
    ''' the base class.
    ''' </summary>
    Public Shadows Property Name As String Implements ICatalogDefinition.Name, ISource.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

End Class
