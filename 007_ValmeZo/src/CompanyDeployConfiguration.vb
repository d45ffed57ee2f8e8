Imports System.IO
Imports Sydadex.Sql

''' <summary>
''' Información necesaria para desplegar el proyecto para 1 empresa y sistema operativo.
''' Algunos de estos parámetros son comunes a todas las empresas, (como el bucket de releases 
''' que está dividido por aplicaciones y empresas), y algo son muy concretos, como las rutas de 
''' los directorios más importantes, la de los EULAs, ...
''' 
''' Son siempre las mismas en todos los ambientes, por eso están centralizados (Sólo en el del servidor de compilación de Azure)
''' y no pueden ser modificados en el fichero config. De momento tampoco se pueden añadir otras que no estén en la priemra instancia de la
''' clase.
''' 
''' Esto no es necesario que se haga así en la v1 de ValmeZo. Se puede refactorizar la idea a la versión final.
''' </summary>
<SDL("COMPANY DEPLOY CONFIGURATION")>
Public Class CompanyDeployConfiguration

    Public Property BucketName As String
    Public Property BuildDirectory As DirectoryInfo
    Public Property EULA As FileInfo
    Public Property NugetEULA As FileInfo
    Public Property ResourcesDirectory As DirectoryInfo
    ''' <summary>
    ''' Handed to every DeployAction through its DeployDatabase property.
    ''' </summary>
    Public Property DeployDatabase As IDataSource
    Public Property LocalPublicDirectory As DirectoryInfo
End Class
