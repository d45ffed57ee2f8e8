' Adds an Application extension that returns the running application's main window first, followed
' by every window the application holds.
Imports System.Runtime.CompilerServices
Imports System.Windows


Public Module ExtensionesDeApplication


    <Extension>
    Public Function WindowsWithErrors(app As Application) As IEnumerable(Of Window)
        Dim ret = New List(Of Window)
        ret.Add(Application.Current.MainWindow)
        ret.AddRange(Application.Current.Windows.OfType(Of Window))
        Return ret
    End Function
End Module
