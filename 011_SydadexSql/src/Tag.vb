''' <summary>
''' Holds name/value assignments written as &lt;&lt;...&gt;&gt; and exposes them as a dictionary for
''' lookup by name.
''' </summary>
Friend Class Tag
    Inherits ScriptNode
    Protected ReadOnly FormatList As AssignmentList

    Sub New(lista As AssignmentList)
        Me.FormatList = lista
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return $"<<{Me.FormatList.Code(config).EnUnaLinea}>>"
    End Function

    Private _Tags As StringDictionary(Of Object)

    ''' <summary>
    ''' Built on first call and then cached. When a name repeats, the first assignment wins because
    ''' later ones are skipped.
    ''' </summary>
    Friend Function Dic() As StringDictionary(Of Object)
        If Me._Tags Is Nothing Then
            Me._Tags = New StringDictionary(Of Object)
            For Each i As Assignment In Me.FormatList.Nodes
                If Not Me._Tags.ContainsKey(i.Name) Then
                    Me._Tags.Add(i.Name, i.NodeValue)
                End If

            Next
        End If

        Return Me._Tags
    End Function

    ''' <summary>
    ''' An unknown name returns Nothing instead of throwing.
    ''' </summary>
    Friend Function [Get](name As String) As Object
        If Me.Dic.ContainsKey(name) Then
            Return Me.Dic.Item(name)
        Else
            Return Nothing
        End If
    End Function
End Class
