' Builds relative paths for server files: a backslash-joined raw path ending in the file name, and
' a slash-joined display path where QuitarNomenclaturaDeOrden strips the order prefix from every
' segment and from the name.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeIServerFile

    <Extension>
    Public Function FullRelativePath(sf As IServerFile) As String
        ' With no path segments, the result is just the file name.
        If sf.Path.IsNullOrEmpty() Then
            Return sf.FileName
        Else
            Return $"{String.Join("\", sf.Path)}\{sf.FileName}"
        End If
    End Function


    <Extension()>
    Public Function SoftRelativePath(sf As IServerFile) As String
        ' Display name comes from Name and FileName via FirstNotNull; if that gives Nothing, the
        ' path branch returns a string ending in a slash.
        Dim displayName As String = {sf.Name, sf.FileName}.FirstNotNull()
        If sf.Path.IsNotNullOrEmpty() Then
            Dim sPath = String.Join("/", sf.PathWithoutOrderPart())
            Dim sName As String = displayName?.QuitarNomenclaturaDeOrden()

            Return $"{sPath}/{sName}"
        Else
            Return displayName?.QuitarNomenclaturaDeOrden()
        End If
    End Function

    <Extension()>
    Public Function PathWithoutOrderPart(sf As IServerFile) As IEnumerable(Of String)
        Return sf.Path.Select(Function(part) part.QuitarNomenclaturaDeOrden())
    End Function

End Module
