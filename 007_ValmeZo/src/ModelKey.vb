''' <summary>
''' Immutable record of one model key: owning model, key type, key name and its columns, plus the
''' referenced model and columns, which are filled in only for foreign keys.
''' </summary>
Public NotInheritable Class ModelKey

    Public ReadOnly Property Model As String
    Public ReadOnly Property KeyType As String
    Public ReadOnly Property Name As String
    Public ReadOnly Property Columns As List(Of String)
    Public ReadOnly Property ReferencedModel As String
    Public ReadOnly Property ReferencedColumns As List(Of String)

    Public Sub New(model As String, keyType As String, name As String, columns As List(Of String), referencedModel As String, referencedColumns As List(Of String))
        _Model = model
        _KeyType = keyType
        _Name = name
        _Columns = columns
        _ReferencedModel = referencedModel
        _ReferencedColumns = referencedColumns
    End Sub

End Class
