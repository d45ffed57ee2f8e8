Public Module ExtensionesDeEnviroment

    'Aqui pones todas las funciones adicionales que quieras para la clase de sistema de la que copias el namespace.
    <Runtime.CompilerServices.Extension>
    Function ToDirectoryInfo(specialDirectory As Environment.SpecialFolder) As IO.DirectoryInfo
        Dim dir = Environment.GetFolderPath(specialDirectory)
        ' Only a Nothing path is stopped here; any other string goes on to ToDirectoryInfo.
        If dir Is Nothing Then Return Nothing

        Return dir.ToDirectoryInfo
    End Function

End Module
