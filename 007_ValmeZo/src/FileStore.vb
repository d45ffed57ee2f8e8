' Abstract base for named, described file stores, serialized polymorphically with a "type"
' discriminator of generic, amazon, google or github; each subclass turns its settings into a
' directory location for a given engine.
Imports System.Text.Json.Serialization
<JsonPolymorphic(TypeDiscriminatorPropertyName:="type")>
<JsonDerivedType(GetType(GenericFileStore), "generic")>
<JsonDerivedType(GetType(AmazonFileStore), "amazon")>
<JsonDerivedType(GetType(GoogleFileStore), "google")>
<JsonDerivedType(GetType(GitHubFileStore), "github")>
<JsonNamingCamelCasePolicy()>
Public MustInherit Class FileStore
    Implements Sql.IFileStore
    Public Property Name As String Implements Sql.IFileStore.Name
    Public Property Description As String Implements Sql.IFileStore.Description
    Public MustOverride Function DirectoryLocation(engine As EngineContext) As IDirectoryLocation


End Class
