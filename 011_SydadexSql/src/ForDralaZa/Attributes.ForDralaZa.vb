Partial Public Class TableNameAttribute

    ''' <summary>The schema the table stands in, where the entity names one: &lt;TableName("Github", "Commits")&gt;.</summary>
    Public ReadOnly Property Schema As String

    Public Sub New(schema As String, name As String)
        Me.Schema = schema
        Me.Name = name
    End Sub

End Class

''' <summary>The column of this property takes NULL (an entity's column is NOT NULL otherwise).</summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class NullAttribute : Inherits Attribute
End Class
