Imports System.IO
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Partial Public Class EngineContext
    Implements ISharedContext

    Property Environment As IEtlEnvironment Implements ISharedContext.Environment
    ReadOnly Property EtlEnvironment As EtlEnvironment
        Get
            Return Me.Environment
        End Get
    End Property

    Public Property EnvironmentName As String

    Public Property Request As ApiRequest

    Public Property EtlOptions As IEtlOptions Implements ISharedContext.EtlOptions

    Public Property ParseOptions As New ParseOptions

    'se utiliza para saber si el usuario decidió importar todo a singular o 
    'dejar las hojas de excel y las tablas con su nombre original
    Public Property ProjectConfig As ProjectConfig

    Public Property NorterenId As String Implements ISharedContext.NorterenId

    Public Property NorterenToken As String Implements ISharedContext.NorterenToken

    Public Property SpecialTables As SpecialTablesMappings

    Public Shared Function [Default]() As EngineContext
        Dim engine As New EngineContext With {
            .ParseOptions = Device.CurrentWindowsUser.DefaultParseOptions
        }
        Return engine
    End Function

    Sub New()
    End Sub

    Sub New(engine As EngineContext)
        EtlOptions = engine?.EtlOptions
        ParseOptions = engine?.ParseOptions
        ProjectConfig = engine?.ProjectConfig
        Connection = engine?.Connection
        Catalogs = engine?.Catalogs
        MaxRows = engine?.MaxRows
        Environment = engine?.Environment
        EnvironmentName = engine?.EnvironmentName
        ' Entries go onto this context's own new stack, so variables added to the copy later are
        ' not pushed onto the source's stack.
        If engine IsNot Nothing Then engine.ExpressionStack.Reverse.ForEach(Sub(item) ExpressionStack.Push(item))
        ProjectConfig = engine?.ProjectConfig
        VirtualStatements = engine?.VirtualStatements
        SpecialTables = engine?.SpecialTables
    End Sub



    ''' <summary>
    ''' Stack usado para el manejo de los helpers
    ''' </summary>
    Public Property ExpressionStack As New ExpressionStack(Me)

    ''' <summary>
    ''' Stack usado para manejar los ámbitos que es la forma
    ''' de agrupar innumerables declaraciones de variables y deswapearlas todas de golpe
    ''' </summary>
    <JsonIgnore()> Property SelectionStack As New Stack(Of FilasSeleccionadas)
    ''' <summary>
    ''' Para activar la creación del MarkDown en caso de uso
    ''' </summary>
    Public Property CreatingMarkDownFilename As String


    ''' <summary>
    ''' Conexión activa que actúa de proveedor del ContextBag
    ''' que se busca llenar, por defecto es la que se usará
    ''' en caso de estar declarado
    ''' </summary>
    Public Property Connection As IDataSource Implements ISharedContext.Connection
    Public Property Catalogs As IEnumerable(Of ICatalog) Implements ISharedContext.Catalogs
    Property MaxRows As New Integer?


    Property Timeout As Integer = 0
    Friend ReadOnly Stack As New Stack(Of EngineAction)
    ''' <summary>
    ''' Listado de errores que ya han sido informados en log file
    ''' Para evitar repetidos logs
    ''' </summary>
    ReadOnly ExcepcionesYaInformadas As New List(Of Exception)
    Property CalledActions As New List(Of EngineAction)
    ''' <summary>
    ''' Solicitudes a la API que se van metiendo en la qeue para que el caller las solicite.
    ''' </summary>
    <JsonIgnore> Property RenreVoExecutionRequest As New List(Of ExecutionAction)

    Public Sub Execute(action As EngineAction)
        If action Is Nothing Then Throw New ArgumentNullException("Action")
        ' An action started while another runs becomes its child. One started outside any action
        ' is attached to the parent it already names, or, failing that, kept in CalledActions.
        If CurrentAction IsNot Nothing Then
            action.ParentAction = CurrentAction
            CurrentAction.AddCalledAction(action)
        ElseIf action.ParentAction IsNot Nothing Then
            action.ParentAction.AddCalledAction(action)
        Else
            'sin Current action ni Parent action (para que) tiene que ser pq esta
            'haciéndose de manera centralizada y recursivamente
            CalledActions.Add(action)
        End If
        ' Pushed before the Try and popped in the Finally, so the stack is unwound even when
        ' Invoke throws. Nested Execute calls made from Invoke see this action as CurrentAction.
        Stack.Push(action)
        Try
            action.Status = ExecutionStatus.Executing
            action.StartExecutionDate = SessionInformation.UniqueNow
            action.DbLogStart(Me)
            action.Invoke(Me)
            ' Cancellation is only checked after Invoke returns. It is raised as an exception so
            ' the action ends with status Error rather than Correct.
            If action.IsCanceled Then Throw New SydadexException(Language.Literals.ActionCanceledByTheUser)
            action.Status = ExecutionStatus.Correct
        Catch ex As Exception
            ex = ex.RelevantException
            action.Exception = ex
            action.Status = ExecutionStatus.Error
            ' The same exception passes through every enclosing Execute on its way out, so this
            ' check makes only the innermost action write it to the log.
            If Not ExcepcionesYaInformadas.Contains(ex) Then
                action.Logger.WriteError(ex)
                ExcepcionesYaInformadas.Add(ex)
            End If
            ' The caught exception is rethrown as caught. The value from RelevantException is only
            ' stored on the action and logged.
            Throw
        Finally
            ' Runs on success, error and cancellation alike.
            action.EndExecutionDate = Date.Now
            action.DbLogEnd()
            Stack.Pop()
        End Try
    End Sub

    Friend ReadOnly Property CurrentAction As EngineAction
        Get
            ' An empty stack yields Nothing, which makes the logging members fall back to
            ' ContextLogger.
            Return If(Stack.IsEmpty, Nothing, Stack.Peek)
        End Get
    End Property

    Public ReadOnly Property CurrentLogger As Logger
        Get
            Return CurrentAction?.Logger
        End Get
    End Property
    Public ReadOnly Property ContextLogger As New Logger
    Function WriteMessage(text As String, style As MessageStyle, Optional exception As Exception = Nothing, Optional timed As Boolean = False) As ILogMessage
        Return If(CurrentLogger, ContextLogger).WriteMessage(text, style, exception, timed)
    End Function
    Sub WriteMessage(message As LogMessage)
        Call If(CurrentLogger, ContextLogger).WriteLine(message)
    End Sub
    Sub Cancel()
        ' Does nothing when no action is running, because LastOrDefault then yields Nothing.
        Stack.LastOrDefault?.Cancel
    End Sub
    Function ActualLogDirectory() As DirectoryInfo
        Dim bak = Config.Common.BakDirectory
        ' Nothing when no backup directory is configured.
        Return If(bak Is Nothing, Nothing, bak.MonthlyDirectory)
    End Function

    Sub AddVariable(variableName As String, value As Object) Implements ISharedContext.AddVariable
        If TypeOf value Is JsonElement Then
            ' A JsonElement is turned into a plain object first, so CreateExpression receives an
            ' ordinary value.
            value = DirectCast(value, JsonElement).Deserialize(Of Object)
        End If
        ' Called as a function (on an Object an extension method is not found); Nothing is the NULL value.
        Dim expr = ExtensionesDeObject.CreateExpression(If(value, DBNull.Value))
        Me.AddVariable(variableName, expr)
    End Sub
    Sub AddVariable(key As String, expr As IExpression) Implements ISharedContext.AddVariable
        ' Each single variable is pushed as its own dictionary, so every call adds one level to
        ' the expression stack.
        Dim dic As New ExpressionDictionary From {
                {key, expr}
        }
        AddVariables(dic)
    End Sub
    Sub AddVariables(dic As ExpressionDictionary) Implements ISharedContext.AddVariables
        If dic IsNot Nothing Then
            ExpressionStack.Push(dic)
        End If
    End Sub


    ''' <summary>
    ''' Se usa como hack para pasar el @USER al SqlParser
    ''' ya que de manera genérica no existe ningún otro mecanismo
    ''' para indicarle que expanda una variable
    ''' </summary>
    Sub AddParseVariables(items As IEnumerable(Of ISqlVariable))
        For Each item In items
            AddParseVariable(item)
        Next
    End Sub

    Function AddParseVariable(key As String, value As String) As SqlVariable
        Dim var As New SqlVariable(key, value)
        AddParseVariable(var)
        Return var
    End Function

    Sub AddParseVariableIfNotExists(var As ISqlVariable)
        ' Only the name is compared; an existing variable with that name keeps its value.
        If Not ParseOptions?.Variables.EmptyIfNull.Any(Function(v) v.IsNamed(var.Name)) Then
            AddParseVariable(var)
        End If
    End Sub

    Sub AddParseVariable(var As ISqlVariable)
        If ParseOptions Is Nothing Then ParseOptions = New Sql.ParseOptions
        ' The new variable is placed first in a new list, ahead of any earlier one with the same
        ' name.
        ParseOptions.Variables = {var}.Concat(ParseOptions.Variables.EmptyIfNull()).ToList
    End Sub
    Public ReadOnly Property ExpressionDictionary As ExpressionDictionary Implements ISharedContext.ExpressionDictionary
        Get
            Return ExpressionStack.Dictionary
        End Get
    End Property
    Public Property PendingBulks As List(Of PendingBulk) Implements ISharedContext.PendingBulks
    Public Property VirtualStatements As List(Of IVirtualStatement) Implements ISharedContext.VirtualStatements
    Function Clone() As EngineContext
        ' Unlike the copying constructor, this leaves out the expression stack, ProjectConfig and
        ' EnvironmentName. The members it does set refer to the same objects as this context.
        Return New EngineContext With {
            .Connection = Connection,
            .ParseOptions = ParseOptions,
            .Catalogs = Catalogs,
            .Environment = Environment,
            .VirtualStatements = VirtualStatements,
            .EtlOptions = EtlOptions,
            .MaxRows = MaxRows,
            .SpecialTables = SpecialTables
        }
    End Function

    Function GetCatalogByGuid(guid As String) As ICommonCatalog
        Return Catalogs.EmptyIfNull.FirstOrDefault(Function(c) c.Guid = guid)
    End Function

    Property SaveAllLogsInMemory As Boolean Implements ISharedContext.SaveAllLogsInMemory
        Get
            ' Until a value is set, this follows whether the entry assembly is WPF. After that the
            ' stored value is always returned.
            Return If(_SaveAllLogsInMemory, EntryAssembly.IsWpf)
        End Get
        Set(value As Boolean)
            _SaveAllLogsInMemory = value
        End Set
    End Property

    Private _SaveAllLogsInMemory As Boolean?


    Property ForceNoAlter As Boolean Implements ISharedContext.ForceNoAlter


    Function GetConnectionByName(connectionName As String) As IDataSource Implements ISharedContext.GetConnectionByName
        Return Environment?.Cast(Of EtlEnvironment).GetConnectionByName(connectionName)
    End Function

    Function GetConnectionByNameOrDefault(connectionName As String) As IDataSource
        ' A null or empty name selects the context's default Connection.
        Return If(connectionName.IsNullOrEmpty, Connection, GetConnectionByName(connectionName))
    End Function

    Function GetFileStoreByName(name As String) As FileStore
        ' A Nothing name returns Nothing, but an unknown name, or no environment at all, throws
        ' KeyNotFoundException.
        If name Is Nothing Then Return Nothing
        Dim store = Environment?.FileStores.EmptyIfNull.FirstOrDefault(Function(fs) fs.Name.EsEquivalente(name))
        If store Is Nothing Then Throw New KeyNotFoundException(String.Format(Language.Literals.StorageNotFoundParameterBetweenQuotes, name))
        Return store
    End Function
    ''' <summary>
    ''' En caso de locaciones filestore o directorios relativos que puedan tener una base tomada
    ''' del environment, devuelve la filestore asociada
    ''' </summary>
    Function GetFileStoreByLocationUrl(location As String) As FileStore
        Dim ruta = ExtensionesDeString.TryToAbsoluteUri(location)
        ' In a file store URL the host part is the store name.
        If ruta.HasFileStoreProtocol Then Return Me.GetFileStoreByName(ruta.Host)
        Return Nothing
    End Function
    Function GetFileStoreDirectoryByName(name As String) As IDirectoryLocation
        Return GetFileStoreByName(name).DirectoryLocation(Me)
    End Function

    Function GetCredentialsByName(name As String) As IVendorCredentials
        Return Me.EtlEnvironment?.GetCredentialsByName(name)
    End Function

    Public ReadOnly Property AssemblyShortDescription As String Implements ISharedContext.AssemblyShortDescription
        Get
            Return EntryAssembly.ShortDescription
        End Get
    End Property

    Public Function IsAnnonymous() As Boolean
        ' SingleOrDefault throws if more than one variable is named exactly "@USER". The context
        ' is anonymous when there is none or its expression is DBNull.
        Dim var = Me?.ParseOptions?.Variables.EmptyIfNull.Where(Function(v) v.Name = "@USER").SingleOrDefault
        Return var Is Nothing OrElse var.Expression.IsDBNull
    End Function

End Class
