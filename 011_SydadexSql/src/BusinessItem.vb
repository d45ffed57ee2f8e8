''' <summary>
''' Holds one business item of a catalog as plain settable properties behind IBusinessItem, with no
''' logic of its own; items nest through Items and point back to their owning Catalog. It carries
''' SerializationPriority High, while Catalog carries Low.
''' </summary>
<SerializationPriority(SerializationPriorities.High)> _
Friend Class BusinessItem
    Implements IBusinessItem

#Region "Properties"

    Public Property Guid As String Implements IBusinessItem.Guid

    Public Property AlternativeGuids As List(Of String) Implements IBusinessItem.AlternativeGuids
    Public Property GeographyType As GeographyType Implements IBusinessItem.GeographyType

    Private _IsGeographicDimension As Boolean
    ''' <summary>
    ''' Stored in the field _IsGeographicDimension, whose name differs from the property's; the
    ''' accessors only read and write that field.
    ''' </summary>
    Public Property IsGeographyDimension As Boolean Implements IBusinessItem.IsGeographyDimension
        Get
            Return _IsGeographicDimension
        End Get
        Set(value As Boolean)
            _IsGeographicDimension = value
        End Set
    End Property
    Public Property MapPath As String Implements IBusinessItem.MapPath
    Public Property MapAttribute As String Implements IBusinessItem.MapAttribute
    <DontSerializeEmpty>
    Public Property Authorizations As IEnumerable(Of IAuthorization) Implements IBusinessItem.Authorizations

    Public Property Definition As IExpression Implements IBusinessItem.Definition

    Public Property Items As IEnumerable(Of IBusinessItem) Implements IBusinessItem.Items

    Public Property Catalog As ICatalog Implements IBusinessItem.Catalog

    Public Property Name As String Implements IBusinessItem.Name

    Public Property ForbiddenTables As IEnumerable(Of String) Implements IBusinessItem.ForbiddenTables

#End Region


End Class
