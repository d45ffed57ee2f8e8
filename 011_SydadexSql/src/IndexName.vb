''' <summary>
''' Index name that keeps an unbracketed copy for generated existence checks and renders that copy
''' through EncorchetaSiToca; shared helpers build IF NOT EXISTS and drop-if-exists text for any raw
''' name.
''' </summary>
Class IndexName
    Inherits Identifier

    Friend ReadOnly SinCorchetes As String
    Public Sub New(ByVal nombre As String)
        MyBase.New(IdentifierType.Index, nombre)
        SinCorchetes = nombre.Desencorcheta()
    End Sub

    Public Overloads Function IfNotExistsCode() As String
        Return IfNotExistsCode(SinCorchetes)
    End Function

    Public Overloads Shared Function IfNotExistsCode(ByVal name As String) As String
        Return $"IF NOT EXISTS (select name from sys.indexes where upper(name)='{name.ToUpperInvariant}')"
    End Function

    Public Overloads Shared Function DropIfExistsCode(ByVal indexName As String, ByVal tableName As String, ByVal isUnique As Boolean) As String
        Dim output As New System.Text.StringBuilder
        ' The guard also requires is_unique to match, so a drop meant for a unique index skips a
        ' non-unique index of the same name.
        output.AppendLine($"IF EXISTS (select name from sys.indexes where upper(name)='{indexName.ToUpperInvariant}'" +
                          $" and is_unique={If(isUnique, "1", "0")})")
        output.AppendLine($"DROP INDEX {indexName.EncorchetaSiToca} ON {tableName}")
        Return output.ToString
    End Function

    Friend Overrides Function Code(ByVal config As Config) As SqlString
        Return SinCorchetes.EncorchetaSiToca()
    End Function
End Class
