' Pairs a path with its password, which carries SerializeEncryptedAttrribute.
Imports Sydadex.Sql

<SDL("FILE PASSWORD", SerializationModes.Attributes)> Public Class FilePasword
    Public Property Path As String
    <SerializeEncryptedAttrribute> Public Property Password As String
End Class
