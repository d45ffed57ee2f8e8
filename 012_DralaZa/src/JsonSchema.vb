' Describes a type through reflection as a title, description and a map from each serializable
' property name to its description and lowercased CLR type name; GetSchema serializes that
' description. JsonMessage separately wraps a single message string.
Imports ValmeZo
Imports Sydadex.Sql

Public Class JsonSchema
    ReadOnly ExcludedTypes As IEnumerable(Of Type) = {GetType(ObjectDictionary)}

    Sub New(t As Type)
        Title = t.Name
        Description = t.GetDescription
        ' Excluded types keep their title and description, but Properties stays Nothing.
        If ExcludedTypes.Contains(t) Then Return
        Properties = New StringDictionary(Of JsonSchemaProperty)()
        For Each prop In t.GetSerializableProperties
            Properties.Add(prop.Name, New JsonSchemaProperty(prop))
        Next
    End Sub

    Public Property Title As String
    Public Property Description As String
    Public Property Properties As StringDictionary(Of JsonSchemaProperty)


    Public Function GetSchema() As String
        Return Me.JsonSerialize()
    End Function

End Class

Public Class JsonSchemaProperty
    Sub New(prop As Reflection.PropertyInfo)
        ' The type name is the CLR name lowercased, so an Int32 property is reported as "int32".
        Type = prop.PropertyType.Name.ToLower
        Description = prop.GetDescription
    End Sub

    Public Property Description As String
    Public Property Type As String
End Class

Public Class JsonMessage
    Public Sub New()

    End Sub
    Public Sub New(msg As String)
        Message = msg
    End Sub
    Property Message As String
End Class
