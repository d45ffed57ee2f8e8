''' <summary>
''' An INSERT statement, optionally preceded by a WITH list.
''' </summary>
Class InsertStatement
    Inherits DMLStm


    Public Property WithList As WithList

    Private InsertType As EtlType

    Private Tabla As TableName
    Private Campos As ColumnNameList
    Private Values As InsertValues

    Public Sub New(ByVal tipo As EtlType,
                       ByVal tableName As TableName,
                       ByVal campos As ColumnNameList,
                       ByVal values As InsertValues)
        MyBase.New(InstructionType.Insert, tableName)
        Me.InsertType = tipo
        Me.Tabla = tableName
        Me.Campos = campos
        Me.Values = values
    End Sub

    Friend Overrides Function SqlCode(ByVal config As Config) As SqlString
        Dim output As New System.Text.StringBuilder

        ' WithList must be set before SqlCode runs. An empty list writes no WITH clause.
        If Me.WithList.Nodes.Count <> 0 Then
            output.AppendLine(Me.WithList.Code(config).TrimCrLf)
        End If
        ' The column list follows the table with no space, as in INSERT INTO [dbo].[t](a, b)
        ' values(1, 2); INTO is written because ANSI dialects require it.
        output.Append($"INSERT INTO {Tabla.Code(config)}({Campos.Code(config)})" +
                      $"{Values.Code(config)};")
        Return output.ToString
    End Function
End Class
