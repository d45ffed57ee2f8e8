' Starts the WPF application through Wpf.Start.Main on an STA thread.
Namespace Sydadex.Etl
Module StartEtl

    <STAThread>
    Sub Main(ByVal params() As String)
        Wpf.Start.Main(Of Application)()
    End Sub

End Module
End Namespace
