''' <summary>
''' Renders PARTITION BY with its column list. Without a list it gives the bare keyword when
''' config.IsRenreVo is set, and Nothing otherwise.
''' </summary>
Friend Class PartitionBy
    Inherits ScriptNode


    Sub New(list As ColumnNameList)
        Me.ColumnNameList = list

    End Sub

    Friend ColumnNameList As ColumnNameList

    Friend Overrides Function Code(config As Config) As SqlString
        If Me.ColumnNameList IsNot Nothing Then
            Return "PARTITION BY " & Me.ColumnNameList.Code(config)

        ElseIf config.IsRenreVo Then
            Return "PARTITION BY"
        Else
            Return Nothing
        End If
    End Function
End Class
