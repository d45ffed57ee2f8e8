''' <summary>
''' Describes an installed program file for a product and architecture, built either from an
''' assembly through its file and product, or given directly. IsValidState requires the file, the
''' update executable and the launcher to exist, and the newest version under the install root to
''' equal the current update info version. The result is cached in a shared field, so the first
''' instance that reads it fixes the value for every instance.
''' </summary>
Public Class Squirrel
    Public ReadOnly Property File As System.IO.FileInfo
    Public ReadOnly Property Product As SydadexProducts
    Public ReadOnly Property Architecture As Architectures

    Public Sub New(assembly As Reflection.Assembly, arch As Architectures)
        Me.New(assembly.AssemblyFile(), assembly.Product(), arch)
    End Sub

    Public Sub New(file As IO.FileInfo, product As SydadexProducts, arch As Architectures)
        Me.File = file
        Me.Product = product
        Me.Architecture = arch
    End Sub

    Private Shared _IsValidState As Boolean?

    Public ReadOnly Property IsValidState As Boolean
        Get
            If Not Squirrel._IsValidState.HasValue Then
                Dim assemblyVersion = CurrentVersionInfo?.Version
                Squirrel._IsValidState = Not File Is Nothing AndAlso File.Exists AndAlso Files.UpdateExe IsNot Nothing AndAlso Files.SquirrelLauncher.Exists AndAlso Not assemblyVersion Is Nothing AndAlso SydadexDirectories.SquirrelRoot.LastVersion().IsEqualVersion(assemblyVersion)
            End If
            Return Squirrel._IsValidState.Value
        End Get
    End Property

    Public ReadOnly Property CurrentVersionInfo As UpdateInfo
        Get
            Return CommonResources.UpdateInfo
        End Get
    End Property

    Public ReadOnly Property LastVersionInfo As UpdateInfo
        Get
            Return Me.Product.TryLastVersionForSquirrel(Me.Architecture)
        End Get
    End Property
End Class
