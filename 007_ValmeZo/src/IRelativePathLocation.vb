Imports Sydadex.Sql

''' <summary>Localización relativa a un directorio de bases de datos.<br/>
''' <see cref="IRelativePathLocation.Path"/> indica, a nivel de
''' sistema de archivos, la relación de subdirectorios por los qeu hay
''' que pasar hasta llegar al directorio que contiene los metadatos de
''' una base de datos.</summary>
Public Interface IRelativePathLocation
    Inherits ILocation

    ''' <summary>Ruta a partir del directorio de bases de datos.
    ''' </summary>
    <NoSerialize>
    ReadOnly Property Path As String

End Interface
