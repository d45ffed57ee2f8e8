''' <summary>
''' The start of the server administrator.
''' </summary>
Friend Module Start

    <STAThread()> Public Sub Main(params As String())
        Wpf.Start.Main(Of Application)()
    End Sub

End Module
