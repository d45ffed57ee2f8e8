''' <summary>
''' Enums that shared MessageStyle.vb before MessageStyle moved down into Sydadex.Sql.
''' </summary>
Public Enum DataBaseObjectTypes
    <NonTranslatableDescription("DATABASE")> DataBase
    <NonTranslatableDescription("SCHEMA")> Schema
End Enum
Public Enum SqlServerVersions
    <NonTranslatableDescription("(localdb)\v11.0")> v11
    <NonTranslatableDescription("(localdb)\v12.0")> v12
    <NonTranslatableDescription("(localdb)\MSSQLLocalDB")> MSSQLLocalDB
    Other
End Enum
