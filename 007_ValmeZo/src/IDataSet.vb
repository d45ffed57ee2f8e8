Imports ValmeZo
Imports Sydadex.Sql

Public Enum DirectoryKind
    None
    ObjectArray
    [Object]
    Array
    Scalar
    Dictionary
End Enum

<SDL("API DATA")>
Public Interface IApiData
    Property Name As String


    ''' <summary>
    ''' Read-only and excluded from serialization.
    ''' </summary>
    <NoSerialize>
    ReadOnly Property IsDirectory As Boolean

    Property DirectoryKind As DirectoryKind

    Property Predicate As IExpression

    Property Items As IEnumerable(Of ApiData)

    Property Expression As IExpression
    Property IsDescending As Boolean?
    Property OrderPosition As Integer?

    ''' <summary>
    ''' Visible defaults to True and is written out only when it differs from that default.
    ''' </summary>
    <DefaultValue(True)>
    <DontSerializeDefaultValue()>
    Property Visible As Boolean


End Interface
