Imports System.Reflection

''' <summary>
''' The types the program knows: those of the loaded assemblies that reference Sydadex.Sql (or
''' are it). The lists are kept until the set of loaded assemblies changes or InitMemorizers is
''' called (after loading an assembly by hand).
''' </summary>
Public Module CurrentDomain

    Private ReadOnly Lock As New Object
    Private _AssemblyCount As Integer = -1
    Private _AllTypes As List(Of Type)
    Private _AllSdlTypes As List(Of Type)
    Private _DicSerializers As Dictionary(Of Type, Type)

    ''' <summary>The version of the RenreVo language, that of this assembly.</summary>
    Public ReadOnly Property RenreVoVersion As String
        Get
            Return GetType(CurrentDomain).Assembly.GetName.Version.ToString
        End Get
    End Property

    ''' <summary>True when the process is a test run (a test host or test framework is loaded).</summary>
    Public ReadOnly Property IsTesting As Boolean
        Get
            Return LoadedAssemblies.Any(Function(a) a.AssemblyName.StartsWith("xunit", StringComparison.OrdinalIgnoreCase) OrElse
                                                    a.AssemblyName.StartsWith("testhost", StringComparison.OrdinalIgnoreCase) OrElse
                                                    a.AssemblyName.StartsWith("Microsoft.VisualStudio.TestPlatform", StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

    Public ReadOnly Property WindowsUserName As String
        Get
            Return Environment.UserName
        End Get
    End Property

    ''' <summary>A number that identifies this machine (from its name, the same on every run).</summary>
    Public ReadOnly Property MachineId As Integer
        Get
            Dim hash = Security.Cryptography.SHA256.HashData(Text.Encoding.UTF8.GetBytes(Environment.MachineName.ToUpperInvariant))
            Return BitConverter.ToInt32(hash, 0) And Integer.MaxValue
        End Get
    End Property

    Public ReadOnly Property LoadedAssemblies As IEnumerable(Of Assembly)
        Get
            Return AppDomain.CurrentDomain.GetAssemblies.Where(Function(a) Not a.IsDynamic).ToList
        End Get
    End Property

    ''' <summary>Forgets the type lists, so the next call reads the loaded assemblies again.</summary>
    Public Sub InitMemorizers()
        SyncLock Lock
            _AssemblyCount = -1
        End SyncLock
    End Sub

    Private Sub EnsureMemorizers()
        SyncLock Lock
            Dim count = AppDomain.CurrentDomain.GetAssemblies.Length
            If count = _AssemblyCount AndAlso _AllTypes IsNot Nothing Then Return
            Dim types = LoadedAssemblies.Where(Function(a) a.HasReferenceToRenreVoAssembly).
                                         OrderBy(Function(a) a.AssemblyName).
                                         SelectMany(Function(a) a.AllTypes).ToList
            _AllTypes = types
            _AllSdlTypes = types.Where(Function(t) Not t.ContainsGenericParameters AndAlso t.HasSdl).ToList
            _DicSerializers = CreateDicSerializers(types)
            _AssemblyCount = count
        End SyncLock
    End Sub

    Public ReadOnly Property AllTypes As IEnumerable(Of Type)
        Get
            EnsureMemorizers()
            Return _AllTypes
        End Get
    End Property

    Public ReadOnly Property AllClasses As IEnumerable(Of Type)
        Get
            Return AllTypes.Where(Function(t) t.IsClass)
        End Get
    End Property

    ''' <summary>The types written as SDL objects: an SDL attribute on themselves or an ancestor.</summary>
    Public ReadOnly Property AllSdlTypes As IEnumerable(Of Type)
        Get
            EnsureMemorizers()
            Return _AllSdlTypes
        End Get
    End Property

    ''' <summary>
    ''' Which serializer writes each type: every concrete CustomSerializer(Of T) serves T (the
    ''' lowest SerializationPriority wins when two serve the same T) and every type that declares
    ''' an SDL attribute is written by SdlSerializer.
    ''' </summary>
    Public ReadOnly Property DicSerializers As Dictionary(Of Type, Type)
        Get
            EnsureMemorizers()
            Return _DicSerializers
        End Get
    End Property

    Private Function CreateDicSerializers(types As IEnumerable(Of Type)) As Dictionary(Of Type, Type)
        Dim dic As New Dictionary(Of Type, Type)
        Dim serializers = types.Where(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso Not t.ContainsGenericParameters).
                                Select(Function(t) New With {.Serializer = t, .Item = t.GetArgumentFromConstructedGenericType(GetType(CustomSerializer(Of )))}).
                                Where(Function(a) a.Item IsNot Nothing).
                                OrderBy(Function(a) a.Serializer.SerializationPriority).ToList
        For Each s In serializers
            If Not dic.ContainsKey(s.Item) Then dic.Add(s.Item, s.Serializer)
        Next
        For Each t In types.Where(Function(x) Not x.ContainsGenericParameters AndAlso x.HasNotInheritedAttribute(Of SDL))
            If Not dic.ContainsKey(t) Then dic.Add(t, GetType(SdlSerializer))
        Next
        Return dic
    End Function

    Public Function Subclasses(Of T)() As IEnumerable(Of Type)
        Return AllClasses.Where(Function(c) c IsNot GetType(T) AndAlso GetType(T).IsAssignableFrom(c) AndAlso Not c.IsAbstract AndAlso Not c.ContainsGenericParameters).ToList
    End Function

    ''' <summary>A new instance of the one concrete class implementing T; Nothing when there is none.</summary>
    Public Function CreateConcreteType(Of T)() As T
        Dim concrete = GetType(T).ConcreteType
        If concrete Is Nothing Then Return Nothing
        Return CType(concrete.InvokeConstructor, T)
    End Function

    ''' <summary>Runs a query through the program's IQueryExecutor.</summary>
    Public Function ExecuteQuery(query As ICronoConsulta, context As ISharedContext) As DataTable
        Dim executor = CreateConcreteType(Of IQueryExecutor)()
        If executor Is Nothing Then Throw New CronoException("No hay ningún ejecutor de consultas (IQueryExecutor) disponible.")
        Return executor.Execute(query, context)
    End Function

    ''' <summary>The SDL type whose name (or an obsolete name) is the given one.</summary>
    Public Function DeserializationSdlType(name As String) As Type
        Return name.DeserializationSdlType
    End Function

End Module
