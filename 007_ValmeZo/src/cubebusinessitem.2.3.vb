' Adapts one cube item to IBusinessItem as an aggregate measure. The constructor builds a
' CubeBusinessTable, then a BusinessColumn over it, and stores a composite Guid and a Count or Sum
' keyword. Descriptive members such as Name, DataType and IsVisible read through to that private
' column. SQLForSelect and SQLColumn wrap the table name and source code in the aggregate, while
' the table, group, filter, subreport, path, indirect-filter and decimals members return empty
' text.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public Class CubeBusinessItem
    Implements IBusinessItem

    Public Sub New(catalog As ICatalog, cubeItem As ICubeItem)
        Me.Catalog = catalog
        ' This must come before the next line, because the BusinessColumn constructor takes this
        ' table as an argument.
        BusinessTable = New CubeBusinessTable(catalog, cubeItem.CubeTable, cubeItem.BusinessTableGuid)
        BusinessColumn = New BusinessColumn(BusinessTable, cubeItem.BusinessColumn)
        ' The table guid and column guid are joined by a dot; for example, table "T1" and column
        ' "C7" give "T1.C7".
        Guid = cubeItem.BusinessTableGuid & "." & cubeItem.BusinessColumn.Guid
        BusinessTableGuid = cubeItem.BusinessTableGuid
        ' Counter items aggregate with Count and all others with Sum; this keyword prefixes every
        ' expression built by SQLForSelect and SQLColumn.
        AggregationString = If(cubeItem.IsCounter, "Count", "Sum")
    End Sub

    Public Property BusinessTableGuid As String

    Public Property AggregationString As String

    ''' <summary>
    ''' The three JsonIgnore members are computed from the private column, so System.Text.Json
    ''' leaves them out of serialized output.
    ''' </summary>
    <JsonIgnore>
    Public ReadOnly Property ForeignKeys As IEnumerable(Of IForeignKey) Implements IBusinessItem.ForeignKeys
        Get
            Return BusinessColumn.ForeignKeys
        End Get
    End Property
    <JsonIgnore>
    Public ReadOnly Property DataType As DataType Implements IBusinessItem.DataType
        Get
            Return BusinessColumn.DataType
        End Get
    End Property
    <JsonIgnore>
    Public ReadOnly Property Language As Languages Implements IBusinessItem.Language
        Get
            Return BusinessColumn.Language
        End Get
    End Property

    Public Property BusinessTable As IBusinessTable Implements IBusinessItem.BusinessTable

    Public Property Json As String

    Public ReadOnly Property IsPrimaryKey As Boolean Implements IBusinessItem.IsPrimaryKey
        Get
            Return BusinessColumn.IsPrimaryKey
        End Get
    End Property

    Public ReadOnly Property CanBeFiltered As Boolean Implements IBusinessItem.CanBeFiltered
        Get
            Return BusinessColumn.CanBeFiltered
        End Get
    End Property

    Public ReadOnly Property SourceCode As String Implements IBusinessItem.SourceCode
        Get
            Return BusinessColumn.SourceCode
        End Get
    End Property

    Public ReadOnly Property Length As Integer? Implements IBusinessItem.Length
        Get
            Return BusinessColumn.Length
        End Get
    End Property

    Public ReadOnly Property IsExcluded As Boolean Implements IBusinessItem.IsExcluded
        Get
            Return BusinessColumn.IsExcluded
        End Get
    End Property

    Public Property QueryName As String Implements IBusinessItem.QueryName
    Public Property Guid As String Implements IBusinessItem.Guid

    Public ReadOnly Property Name As String Implements IBusinessItem.Name
        Get
            Return BusinessColumn.Name
        End Get
    End Property

    ''' <summary>
    ''' A new ItemXmlDef wrapping this item is created on every read.
    ''' </summary>
    Public ReadOnly Property Definition As XmlDeNegocio Implements IBusinessItem.Definition
        Get
            Return New ItemXmlDef(Me, 0)
        End Get
    End Property

    ''' <summary>
    ''' queryNumber is not used; with Sum, table name "Sales" and source code "amount", the result
    ''' is "Sum(Sales.amount)".
    ''' </summary>
    Public Function SQLForSelect(queryNumber As Integer) As String Implements IBusinessItem.SQLForSelect
        Return $"{AggregationString}({BusinessTable.Name}.{SourceCode})"
    End Function

    Public Function BuildSubreportSql() As String Implements IBusinessItem.BuildSubreportSql
        Return String.Empty
    End Function

    ''' <summary>
    ''' This builds the same text as SQLForSelect, so a change to one should be mirrored in the
    ''' other to keep them equal.
    ''' </summary>
    Public ReadOnly Property SQLColumn As String Implements IBusinessItem.SQLColumn
        Get
            Return $"{AggregationString}({BusinessTable.Name}.{SourceCode})"
        End Get
    End Property

    Public ReadOnly Property SQLTable As String Implements IBusinessItem.SQLTable
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property SQLGroup As String Implements IBusinessItem.SQLGroup
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Returns empty text whatever query is passed in.
    ''' </summary>
    Public Function SQLFilter(query As Query) As String Implements IBusinessItem.SQLFilter
        Return String.Empty
    End Function

    Public ReadOnly Property ShortType As String Implements IBusinessItem.ShortType
        Get
            Return BusinessColumn.ShortType
        End Get
    End Property

    Public ReadOnly Property SourceCatalog As String Implements IBusinessItem.SourceCatalog
        Get
            Return BusinessColumn.SourceCatalog
        End Get
    End Property

    Public ReadOnly Property Path As String Implements IBusinessItem.Path
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Tooltip As String Implements IBusinessItem.Tooltip
        Get
            Return BusinessColumn.Tooltip
        End Get
    End Property

    Public ReadOnly Property FarName As String Implements IBusinessItem.FarName
        Get
            Return BusinessColumn.FarName
        End Get
    End Property

    ''' <summary>
    ''' Reassigning this does not rebuild BusinessTable, which keeps the catalog given to the
    ''' constructor.
    ''' </summary>
    Public Property Catalog As ICatalog

    Public ReadOnly Property IsVisible As Boolean Implements IBusinessItem.IsVisible
        Get
            Return BusinessColumn.IsVisible
        End Get
    End Property

    Public ReadOnly Property DefaultFilterType As FilterType Implements IBusinessItem.DefaultFilterType
        Get
            Return BusinessColumn.DefaultFilterType
        End Get
    End Property

    Public ReadOnly Property ShortGuid As String Implements IBusinessItem.ShortGuid
        Get
            Return BusinessColumn.ShortGuid
        End Get
    End Property

    Public ReadOnly Property IndirectFilter As String Implements IBusinessItem.IndirectFilter
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Decimals As String Implements IBusinessItem.Decimals
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property DisplayName As String Implements IBusinessItem.DisplayName
        Get
            Return BusinessColumn.DisplayName
        End Get
    End Property

    ''' <summary>
    ''' Taken from the column's CustomName, not its DisplayName.
    ''' </summary>
    Public ReadOnly Property LongName As String Implements IBusinessItem.LongName
        Get
            Return BusinessColumn.CustomName
        End Get
    End Property

    ''' <summary>
    ''' Set only in the constructor; every delegating property reads it.
    ''' </summary>
    Private ReadOnly Property BusinessColumn As BusinessColumn

    ''' <summary>
    ''' TryCast yields Nothing, rather than throwing, when the stored catalog is an ICatalog that is
    ''' not a Catalog.
    ''' </summary>
    Private ReadOnly Property ICatalogItem_Catalog As Catalog Implements ICatalogItem.Catalog
        Get
            Return TryCast(Catalog, Catalog)
        End Get
    End Property
End Class
