Imports System.IO

Partial Public Module Directories

    ''' <summary>The machine's path file (path.txt in the data shared by all users); Nothing where the system has no such folder.</summary>
    Public ReadOnly Property PathFile As FileInfo
        Get
            Dim machine = CommonApplicationData
            Return If(machine Is Nothing, Nothing, New FileInfo(Path.Combine(machine.FullName, "path.txt")))
        End Get
    End Property

End Module
