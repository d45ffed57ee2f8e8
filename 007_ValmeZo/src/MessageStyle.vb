Public Enum DataBaseObjectTypes
    <NonTranslatableDescription("DATABASE")> DataBase
    <NonTranslatableDescription("SCHEMA")> Schema
End Enum
''' <summary>
''' Declaration order gives the underlying values 0 to 3. Reordering the members changes any stored
''' or compared numbers.
''' </summary>
Public Enum MessageStyle
    <Image(Images16.Information)> Informative
    <Image(Images16.Check)> Success
    <Image(Images16.Delete)> [Error]
    <Image(Images16.Warning)> Warning
End Enum
Public Enum SqlServerVersions
    <NonTranslatableDescription("(localdb)\v11.0")> v11
    <NonTranslatableDescription("(localdb)\v12.0")> v12
    <NonTranslatableDescription("(localdb)\MSSQLLocalDB")> MSSQLLocalDB
    Other
End Enum
