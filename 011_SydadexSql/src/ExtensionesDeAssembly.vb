' Reflection helpers added to Assembly as extensions. They cover reference checks by simple name,
' type listing that survives partial load failures, and resource access. Two resource schemes
' exist side by side. ResourceManager strings use the base name "{AssemblyName}.Resources", with
' one manager cached per assembly in DicResosources. Manifest streams are named
' "{AssemblyNamespace}.{name}", and GetXmlResource, GetStringResource(String) and ExistsResource
' all build on them through GetStreamResource.
Imports System.Resources
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Xml.Linq

Public Module ExtensionesDeAssembly
    ''' <summary>
    ''' Thread-safe cache, so each assembly gets one ResourceManager, created the first time it is
    ''' asked for.
    ''' </summary>
    Private DicResosources As New Concurrent.ConcurrentDictionary(Of Assembly, ResourceManager)
    <Extension()>
    Public Function CustomAttribute(Of T As Attribute)(assembly As Assembly) As T
        ' Looks only at the assembly itself (inherit False) and yields Nothing when the attribute
        ' is absent.
        Return CType(Attribute.GetCustomAttribute(assembly, GetType(T), False), T)
    End Function

    <Extension()>
    Public Function HasReferenceToRenreVoAssembly(ass As Assembly) As Boolean
        Return ass.HasReferenceToAssembly(Of SDL)()
    End Function


    <Extension()>
    Public Function ReferencingAssemblies(ass As Assembly) As IEnumerable(Of Assembly)
        ' The result is sorted by simple name, so callers see a stable order whatever the load
        ' order was.
        Return CurrentDomain.LoadedAssemblies _
            .Where(Function(a) a.References(ass)) _
            .OrderBy(Function(a) a.AssemblyName)
    End Function

    <Extension()>
    Public Function References(ass As Assembly, referencedAssembly As Assembly) As Boolean
        ' Matching uses the simple name only, so any version or culture of an assembly with that
        ' name counts, and an assembly always references itself.
        Return referencedAssembly Is ass OrElse ass.ReferencedAssembliesNames.Contains(referencedAssembly.AssemblyName)
    End Function

    <Extension()>
    Public Function ReferencedAssembliesNames(ass As Assembly) As IEnumerable(Of String)
        Return ass.GetReferencedAssemblies.Select(Function(a) a.Name)
    End Function

    <Extension()>
    Public Function AssemblyName(ass As Assembly) As String
        Return ass.GetName.Name
    End Function

    <Extension()>
    Public Function HasReferenceToAssembly(Of T)(ass As Assembly) As Boolean
        Dim referencedAssembly = GetType(T).Assembly
        If ass Is referencedAssembly Then Return True
        Dim refs = ass.GetReferencedAssemblies
        ' Same rule as References: either the same assembly, or a referenced simple name equal to
        ' the simple name of T's assembly.
        Return (From name In refs Select name.Name).ToList.Contains(referencedAssembly.GetName.Name)
    End Function

    <Extension()>
    Public Function ResourceManager(ass As Assembly) As ResourceManager
        Return DicResosources.GetOrAdd(ass, Function(a)
                                                ' The base name is the simple name plus
                                                ' ".Resources", so assembly MyLib looks for
                                                ' MyLib.Resources.
                                                Return New ResourceManager(String.Format("{0}.Resources", ass.GetName().Name), ass)
                                            End Function)
    End Function

    <Extension()>
    Public Function GetStringResource(ass As Assembly, resourceName As [Enum]) As String
        ' The enum member name is the resource key, and it is read with the invariant culture
        ' rather than the current UI culture.
        Return ResourceManager(ass).GetString(resourceName.ToString, Globalization.CultureInfo.InvariantCulture)
    End Function

    <Extension()>
    Public Function NotLoadableTypesCount(assembly As Assembly) As Integer
        Try
            assembly.GetTypes()
        Catch rtle As ReflectionTypeLoadException
            ' Types the loader could not load show up as Nothing in Types, so counting them gives
            ' the number of failures; a full load returns 0.
            Return rtle.Types _
                    .Where(Function(t) t Is Nothing).Count
        End Try
        Return 0
    End Function

    <Extension()>
    Public Function AllTypes(assembly As Assembly) As IEnumerable(Of Type)
        Try
            Return assembly.GetTypes
        Catch rtle As ReflectionTypeLoadException
            ' Returns the types that did load and drops the Nothing slots, instead of failing the
            ' whole call.
            Return rtle.Types _
                    .SkipNulls _
                    .ToList()
        Catch ex As Exception
            Throw New CronoException(String.Format("Problema imprevisto al acceder a todos los tipos de ({0})", assembly.AssemblyName), ex, False)
        End Try
    End Function

    <Extension()>
    Public Function FileInfo(assembly As Assembly) As IO.FileInfo
        Return assembly.Location.ToFileInfo(Nothing)
    End Function

    <Extension()>
    Public Function Version(assembly As Assembly) As Version
        Return assembly.GetName.Version
    End Function

    <Extension()>
    Public Function IsCronoAware(assembly As Assembly) As Boolean
        Return assembly.HasAttribute(Of AssemblyCronoAwareAttribute)()
    End Function

    <Extension()>
    Public Function AssemblyNamespace(assembly As Assembly) As String

        ' A type marked with DefaultNamespaceAttribute fixes the namespace. Otherwise the shortest
        ' non-empty namespace wins, so types in A.B and A.B.C give A.B. If neither exists, First
        ' throws.
        Dim sdlType = (From t In assembly.GetTypes _
                    Where t.HasAttribute(Of DefaultNamespaceAttribute)() _
                    ).FirstOrDefault

        If sdlType IsNot Nothing Then Return sdlType.Namespace

        Dim realNes = (From t In assembly.GetTypes _
            Where Not t.Namespace.IsNullOrEmpty _
            Order By t.Namespace.Length _
            Select t.Namespace
            ).First

        Return realNes
    End Function

    <Extension()>
    Public Function GetXmlResource(assembly As Assembly, name As String) As XDocument
        Return assembly.GetStringResource(name).ToXml
    End Function

    <Extension()>
    Public Function GetStringResource(assembly As Assembly, name As String) As String
        Return assembly.GetStreamResource(name).ReadString
    End Function

    <Extension()>
    Public Function GetStreamResource(assembly As Assembly, name As String) As IO.Stream
        ' Manifest names are qualified by namespace, so namespace Foo and name data.xml give
        ' Foo.data.xml.
        Return assembly.GetManifestResourceStream(String.Format("{0}.{1}", assembly.AssemblyNamespace, name))
    End Function

    <Extension()>
    Public Function ExistsResource(assembly As Assembly, name As String) As Boolean
        ' GetManifestResourceStream returns Nothing for an unknown name, and this test relies on
        ' that.
        Return assembly.GetStreamResource(name) IsNot Nothing
    End Function
End Module
