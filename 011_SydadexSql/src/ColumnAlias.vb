''' <summary>
''' Names a column by a ColumnName and may also carry its ColumnDefinition, but rendering writes
''' only the name, through ColumnName.Code, never the definition. Built from a Column, it takes the
''' column's alias as the name, copies the column's PK mark into the name's BK flag and keeps the
''' column's definition. TieneMarcaPK reads that flag back from the name.
''' </summary>
Class ColumnAlias : Inherits ScriptNode
    Public Sub New(ByVal name As ColumnName, Optional ByVal columnDefinition As ColumnDefinition = Nothing)
        Me.ColumnName = name
        Me.ColumnDefinition = columnDefinition
    End Sub
    Public Sub New(ByVal sampleColum As Column)
        Me.New(New ColumnName(sampleColum.Alias) With {.TieneMarcaBK = sampleColum.TieneMarcaPK}, Nothing)
        Me.ColumnDefinition = sampleColum.ColumnDefinition
    End Sub
    Public Sub New(ByVal name As String)
        Me.New(New ColumnName(name), Nothing)
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Return ColumnName.FullName
        End Get
    End Property
    Public Property ColumnName() As ColumnName
    Public Property ColumnDefinition() As ColumnDefinition
    Public ReadOnly Property TieneMarcaPK() As Boolean
        Get
            Return ColumnName.TieneMarcaBK
        End Get
    End Property
    Friend Overrides Function Code(ByVal config As Config) As SqlString
        Return ColumnName.Code(config)
    End Function
End Class
