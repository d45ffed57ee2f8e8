''' <summary>
''' The files a location names (the parser's &lt;file&gt; ::= &lt;FileLocationOrString&gt;): read as FilesId reads
''' the location after its FILE keyword.
''' </summary>
Friend Class Files
    Inherits FilesId

    Sub New(location As Object)
        MyBase.New(location)
    End Sub

End Class
