''' <summary>
''' A script node list started from one [bs] item added directly.
''' </summary>
Friend Class ValueList : Inherits ScriptNodeList(Of [bs])

#Region "Métodos de construcción"

    Sub New(ByVal item As [bs])
        Me.Items.Add(item)
    End Sub

#End Region

End Class
