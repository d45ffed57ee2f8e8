Imports System.IO
Imports System.IO.Compression
Imports Sydadex.Sql

''' <summary>
''' The default project a new ETL project is made from. Its files are in
''' Resources/Default_ETL_Project; the build zips them into the resource Default_ETL_Project.
''' </summary>
Public Module EtlResources

    ''' <summary>
    ''' Writes every file of the default project into the folder, replacing files of the same name.
    ''' </summary>
    Public Sub ExtractDefaultProjectTo(dir As DirectoryInfo)
        Using zip As New ZipArchive(New MemoryStream(My.Resources.Default_ETL_Project))
            zip.ExtractToDirectory(dir.FullName, overwriteFiles:=True)
        End Using
    End Sub

    Public ReadOnly Property DefaultEtlOptions As EtlOptions
        Get
            Return New EtlOptions
        End Get
    End Property

    ''' <summary>
    ''' The Procedures\Initialization.sql of the default project.
    ''' </summary>
    Public ReadOnly Property DefaultInit As String
        Get
            Using zip As New ZipArchive(New MemoryStream(My.Resources.Default_ETL_Project))
                Using reader As New StreamReader(zip.GetEntry("Procedures/Initialization.sql").Open())
                    Return reader.ReadToEnd
                End Using
            End Using
        End Get
    End Property
End Module
