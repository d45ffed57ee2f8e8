' Extension methods that read identity and file details from an Assembly: file names, standard
' assembly attributes, key-value metadata, a color, a product value, the file size and a matching
' executable. Attribute readers return Nothing, or a fallback, when the attribute is absent.
' AssemblyFile turns Location into a FileInfo, and ExecutableFile starts from that FileInfo to
' find an exe beside the assembly.
Imports System.Reflection
Imports Sydadex.Sql

Public Module ExtensionesDeAssembly

    <Runtime.CompilerServices.Extension> _
    Public Function AssemblyFileName(assembly As Reflection.Assembly) As String
        Return assembly.FileInfo.Name
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function NameWithoutExtension(assembly As Reflection.Assembly) As String
        Return assembly.FileInfo.NameWithoutExtension
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function Company(assembly As Reflection.Assembly) As String
        Return assembly.CustomAttribute(Of AssemblyCompanyAttribute)?.Company
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function Description(assembly As Reflection.Assembly) As String
        Return assembly.CustomAttribute(Of AssemblyDescriptionAttribute)?.Description
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function AssemblyProduct(assembly As Reflection.Assembly) As String
        Return assembly.CustomAttribute(Of AssemblyProductAttribute)?.Product
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function AssemblyMetadata(assembly As Reflection.Assembly, key As String) As String
        ' Only the first metadata attribute whose Key equals key is used; with no match the result
        ' is Nothing.
        Return assembly.GetCustomAttributes(Of AssemblyMetadataAttribute).
                Where(Function(a) a.Key = key).
                Select(Function(a) a.Value).FirstOrDefault
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function ToolReleaseName(assembly As Reflection.Assembly) As String
        Return assembly.AssemblyMetadata("ReleaseName")
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function MainColor(assembly As Reflection.Assembly) As NamedColor
        Dim colorIcono As AssemblyColorAttribute = assembly.CustomAttribute(Of AssemblyColorAttribute)
        If colorIcono Is Nothing Then
            ' Without the attribute a fixed default color is returned, so callers never receive
            ' Nothing.
            Return New NamedColor("#FFD24726")
        Else
            Return colorIcono.Color
        End If
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function Product(assembly As Reflection.Assembly) As SydadexProducts
        Dim cProduct As AssemblySydadexProductAttribute = assembly.CustomAttribute(Of AssemblySydadexProductAttribute)
        ' Or does not short-circuit, so IsCronoAware is evaluated even when the
        ' attribute is missing. Either condition gives None.
        If cProduct Is Nothing Or Not assembly.IsCronoAware Then
            ' A product is reported only when the attribute exists and IsCronoAware is true.
            Return SydadexProducts.None
        Else
            Return cProduct.Product
        End If
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function Length(assembly As Assembly) As Long
        ' Dynamic assemblies are skipped because Location throws for them. Assemblies loaded from
        ' bytes have an empty Location. Both cases give 0.
        If Not assembly.IsDynamic Then
            Dim loc = assembly.Location
            If Not loc.IsNullOrEmpty Then
                Return loc.ToFileInfo().Length
            End If
        End If
        Return 0
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function AssemblyFile(assembly As Assembly) As IO.FileInfo
        ' A null assembly or a null Location yields Nothing rather than an exception.
        If assembly Is Nothing Then Return Nothing
        Dim loc = assembly.Location
        If loc Is Nothing Then Return Nothing
        Return loc.ToFileInfo()
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function ExecutableFile(assembly As Assembly) As IO.FileInfo
        Dim assemblyFi = assembly.AssemblyFile
        If assemblyFi Is Nothing OrElse Not assemblyFi.Exists Then
            Return Nothing
        End If
        ' An exe assembly is its own executable. For a library, the code looks for a file with the
        ' same base name and the exe extension in the same directory, such as Tool.exe beside
        ' Tool.dll, and returns it only if it exists.
        If assemblyFi.FileExtension = FileExtensions.exe Then
            Return assemblyFi
        Else
            Dim exefi = assemblyFi.Directory.Combine(assemblyFi.NameWithoutExtension, FileExtensions.exe)
            Return If(exefi.Exists, exefi, Nothing)
        End If
    End Function

    <Runtime.CompilerServices.Extension> _
    Public Function TypesWithAttribute(Of T As Attribute)(assembly As Assembly) As IEnumerable(Of Type)
        ' GetTypes runs immediately and throws ReflectionTypeLoadException if any type cannot be
        ' loaded; the attribute filter runs lazily when the result is enumerated.
        Return assembly.GetTypes.Where(Function(ty) ty.HasAttribute(Of T))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsZeroVersion(assembly As Assembly) As Boolean
        Return assembly.Version.ToString = "0.0.0.0"
    End Function
End Module
