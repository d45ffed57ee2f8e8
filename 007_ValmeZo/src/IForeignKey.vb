' A foreign key: its name and nullability, the local columns and the referenced table's columns,
' and its update and delete rules as text.
#Region "Imports"

Imports System.Xml.Serialization
Imports Sydadex.Sql

#End Region

<SDL("FOREIGN KEY", SerializationModes.IgnoreSecrets)>
Public Interface IForeignKey

    Property Name As String
    Property IsNullable As Boolean
    Property ColumnNames As IEnumerable(Of String)
    Property ReferencedTableName As String
    Property ReferencedColumnNames As IEnumerable(Of String)
    Property UpdateRule As String
    Property DeleteRule As String

End Interface
