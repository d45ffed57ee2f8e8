''' <summary>
''' Wraps a block of free SQL text. SQL output emits the text as is; any other output puts a SQL
''' line before it so it reads back as RenreVo code.
''' </summary>
Friend Class FreeSql
    Inherits DMLStm

    ReadOnly Content As TextValue

    Sub New(content As TextValue)
        MyBase.New(InstructionType.FreeSql)
        Me.Content = content
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then
            Return Me.Content.Code(config)
        End If
        ' Render as RenreVo
        Dim res As New System.Text.StringBuilder
        res.AppendLine("SQL")
        res.AppendLine(Me.Content.Code(config))
        Return res.ToString
    End Function

End Class 'FreeSql
