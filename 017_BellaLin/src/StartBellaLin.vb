' Entry point that starts the WPF Application as a single instance on an STA thread.
Namespace BellaLin
Module StartBellaLin
    <STAThread>
    Public Sub Main(params As String())
        Wpf.Start.SingleInstance(Of Application)(params)
    End Sub
End Module
End Namespace
