' Models a cube as a list of possibly nested items plus a predicate set, both bound to a source
' catalog that is deserialized from a file location. Setting SourceCatalogLocation loads or clears
' the catalog and pushes it into Predicates. Initialize does the same rebinding and re-parses
' every item expression against that catalog, so it must run after the catalog is known.
' RenreVoSentence turns the non-folder items and predicates into one SELECT text, which
' AtomicQueries and FullJoinQuery hand back to the catalog to parse or transpile. Save and Delete
' act on the cube's own file, and LoadDataBase runs a creation action over Connection.
Imports System.IO
Imports System.Text
Imports Sydadex.Sql

''' <summary>
''' A cube is a set of items and predicates over a source catalog. It is rendered as one
''' RenreVo SELECT.
''' </summary>
Public Class Cube : Implements ICube

    Public Const CUBES_DATABASE As String = "CRONO CUBES"

    ''' <summary>
    ''' Este es el identificador del cubo, que servirá para nombrar el
    ''' esquema propio del cubo, si no lo tuviera directamente.
    ''' </summary>
    Public Property Guid As String = Maths.CreateGuid(8) Implements ICube.Guid

    Public Property Connection As IDataSource Implements ICube.Connection

    Public Property CubeItems As New List(Of ICubeItem) Implements ICube.CubeItems
    Public WithEvents Predicates As New MultiPredicate
    ''' <summary>
    ''' The getter always yields Nothing. The setter replaces Predicates with a new MultiPredicate,
    ''' and because Predicates is WithEvents, any Handles clauses move to the new instance.
    ''' </summary>
    Private Property ICube_Predicates As ICronoConsulta Implements ICube.Predicates
        Get
            Return Nothing
        End Get
        Set(value As ICronoConsulta)
            ' Binds to whatever SourceCatalog holds right now. If the catalog is not loaded yet,
            ' the SourceCatalogLocation setter or Initialize rebinds it later.
            Predicates = New MultiPredicate(value) With {.Catalog = SourceCatalog}
        End Set
    End Property

    Private Property ICube_CubePredicates As IEnumerable(Of IQueryPredicateBase) Implements ICube.CubePredicates
        Get
            Return Predicates.SubPredicates
        End Get
        Set(value As IEnumerable(Of IQueryPredicateBase))
            Predicates = New MultiPredicate(value) With {.Catalog = SourceCatalog}
        End Set
    End Property

    Public Property SourceCatalogLocation As FileInfoLocation Implements ICube.SourceCatalogLocation
        Get
            Return _SourceCatalogLocation
        End Get
        Set(value As FileInfoLocation)
            ' The order is store location, then load or clear the catalog, then rebind Predicates,
            ' so the predicates never keep a catalog from a previous location.
            _SourceCatalogLocation = value
            If value Is Nothing Then
                Me.SourceCatalog = Nothing
            Else
                Me.SourceCatalog = _SourceCatalogLocation.SydadexDeserialize(Of ICommonCatalog)
            End If
            Predicates.Catalog = Me.SourceCatalog
        End Set
    End Property
    Private _SourceCatalogLocation As FileInfoLocation

    Public Property SourceCatalog As ICommonCatalog

    Public ReadOnly Property DataBaseSchema As String
        Get
            If Me.SourceCatalog Is Nothing Then Return Nothing
            ' For example, a catalog named Sales and Guid ab12cd34 give Sales_ab12cd34, which is
            ' then passed through EncorchetaSiToca.
            Return $"{SourceCatalog.Name}_{Guid}".EncorchetaSiToca
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return CubeLocation?.NameWithoutExtension
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(cubeText As String)
        ' Deserialization fills the properties of this same instance, so Initialize can then
        ' rebind them to the loaded catalog.
        Sydadex.Sql.ExtensionesDeString.CronoDeserializeInto(cubeText, Me)
        Initialize()
    End Sub

    Public Sub New(location As FileInfoLocation)
        Me.New(location.ReadAllText)
        ' CubeLocation is assigned only after the chained constructor has run Initialize, so Name
        ' is Nothing during initialization.
        Me.CubeLocation = location
    End Sub

    Public Property CubeLocation As FileInfoLocation

    Public Function AllItems() As IEnumerable(Of CubeItem)
        ' Flattens through each item's own AllItems, so items nested under folders are included.
        Return CubeItems.SelectMany(Function(i As CubeItem) i.AllItems)
    End Function

    Public Sub Initialize()
        Me.Predicates.Catalog = Me.SourceCatalog
        For Each x In AllItems()
            If x.Expression IsNot Nothing Then
                ' Renders the stored expression to text and parses it again against the current
                ' catalog, which ties each expression to that catalog.
                x.Expression = x.Expression.RenreVo.ToExpression(Me.SourceCatalog)
            End If
        Next
    End Sub

    ReadOnly Property RenreVoSentence As String
        Get
            ' Rendering needs the catalog for the FROM clause, so a missing catalog fails here
            ' with a CronoException instead of producing partial text.
            If Me.SourceCatalog Is Nothing Then Throw New CronoException(Language.Literals.SourceCatalogOfCubeNotSet)
            Dim sb As New StringBuilder
            sb.AppendLine("SELECT")
            ' Folder items produce no column. Each other item becomes a tab, its expression text
            ' and its alias; two items give "\tA [x]," and "\tB [y]" on separate lines.
            Dim l = AllItems.Where(Function(i) Not i.IsFolder).Select(Function(i) $"{vbTab}{i.Expression.RenreVo} {i.Name.EncorchetaSiToca}")
            sb.AppendLine(String.Join("," & vbCrLf, l))
            sb.AppendLine($"FROM DATABASE {SourceCatalog.Name.EncorchetaSiToca}")
            ' The WHERE clause is added only when at least one predicate exists, so an empty
            ' predicate set yields a query with no filter.
            If Predicates.Predicados.Count > 0 Then sb.AppendLine($"WHERE {Predicates.RenreVo()}")
            Return sb.ToString
        End Get
    End Property

    Public Function AtomicQueries() As IEnumerable(Of IAtomicQuery)
        ' Depends on RenreVoSentence, so it throws the same CronoException when no catalog is set.
        Return Me.SourceCatalog.ParseSingleSelect(RenreVoSentence).AtomicQueries
    End Function

    ''' <summary>
    ''' Devuelve una consulta hecha con JOINs de todos los atómicos involucrados.
    ''' </summary>
    Public Function FullJoinQuery() As ICronoConsulta
        ' With no catalog the null-conditional skips the whole call, including RenreVoSentence, so
        ' this method returns Nothing instead of throwing.
        Dim q = Me.SourceCatalog?.TranspileSingle(RenreVoSentence)
        Return Me.SourceCatalog?.ParseSingleSelect(q)
    End Function

    Public Sub Save()
        ' Does nothing when the cube has no file. Otherwise it creates the directory if needed and
        ' overwrites the file with the serialized cube.
        If Me.CubeLocation?.File Is Nothing Then Exit Sub
        Me.CubeLocation.File.Directory.CreateIfNotExists()
        CubeLocation.File.WriteText(Me.CronoSerialize)
    End Sub

    Public Sub Delete()
        If Me.CubeLocation?.File Is Nothing Then Exit Sub
        ' Deletes only when the file exists at this moment, so a repeated Delete is harmless.
        If Me.CubeLocation.File.ExistsNow Then Me.CubeLocation.File.Delete()
    End Sub

    Public ReadOnly Property IsCronoServerSource As Boolean
        Get
            Return Me.SourceCatalog.UsesServerEndPoints
        End Get
    End Property

    Sub LoadDataBase()
        Dim action As New CreateCubeDataBaseAction(Me)
        ' The engine context gets only this cube's Connection, and the creation action reads
        ' everything else from the cube.
        Dim engine = New EngineContext With {.Connection = Me.Connection}
        engine.Execute(action)
    End Sub

End Class
