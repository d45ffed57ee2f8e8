' Declares the kinds of folder and value shape a node can take, and the contract for a tree of API
' data nodes. Each node carries a name, child items, optional predicate and sort settings,
' visibility, and an entity mapping. The DirectoryKind property is typed as ApiDirectoryKind, not
' as the enum declared here.
Imports ValmeZo
Imports Sydadex.Sql

Public Enum DirectoryKind
    None
    ObjectArray
    [Object]
    Array
    Scalar
    Dictionary
    ''' <summary>Kinds of the API tree's folders (icons in NodeApiDataDirectory; FieldList keeps an expression).</summary>
    Package
    DirectoryOfFlows
    SchemeUml
    Text
    FieldList
End Enum

<SDL("API DATA")>
Public Interface IApiData
    Property Name As String


    ''' <summary>
    ''' IsDirectory is computed on read and kept out of serialized output.
    ''' </summary>
    <NoSerialize>
    ReadOnly Property IsDirectory As Boolean

    Property DirectoryKind As ApiDirectoryKind

    Property Predicate As IExpression

    Property Items As IEnumerable(Of IApiData)

    Property Expression As IExpression
    Property IsDescending As Boolean?
    Property OrderPosition As Integer?

    ''' <summary>
    ''' Visible defaults to True, and that default value is left out when serializing.
    ''' </summary>
    <DefaultValue(True)>
    <DontSerializeDefaultValue()>
    Property Visible As Boolean

    ''' <summary>
    ''' Members ApiData implements and its callers (ApiContext, ApiResource, LanguageGenerator) read.
    ''' </summary>
    Property Top As Integer?
    Property IsNullable As Boolean?
    Function IsDataNullable() As Boolean
    Function TableColumn() As ICommonTableColumn
    Function GetClassDefinition(lang As GeneratorLanguages) As String
    ReadOnly Property IsEntity As Boolean
    Property EntityName As String
    ReadOnly Property FullEntityName As String
    Property ReferencedEntityName As String
    ReadOnly Property ActualItems As IEnumerable(Of IApiData)
    Function AllItems() As IEnumerable(Of ApiData)

End Interface
