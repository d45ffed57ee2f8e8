' Declares the Windows shell call SHAddToRecentDocs, which adds a file to the recent documents
' list, with its flag values.
Imports System.Runtime.InteropServices

Public Module Recientes

    ''' <summary>
    ''' The file is marshaled as an ANSI string, which matches the Path flag (2); a character with
    ''' no ANSI mapping throws rather than becoming a best-fit substitute.
    ''' </summary>
    <DllImport("Shell32.dll", EntryPoint:="SHAddToRecentDocs", BestFitMapping:=False, ThrowOnUnmappableChar:=True)>
    Public Sub SHAddToRecentDocs(flags As ShellAddToRecentDocsFlags, <MarshalAs(UnmanagedType.LPStr)> file As String)
    End Sub

    <Flags> Public Enum ShellAddToRecentDocsFlags
        Pidl = 1
        Path = 2
    End Enum
End Module
