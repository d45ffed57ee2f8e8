Imports Sydadex.Sql.ExtensionesDeObject_Sql

''' <summary>
''' Fichero de configuración de la conversión
''' </summary>
Friend Class Config

    ''' <summary>
    ''' Devuelve las options de inicialización
    ''' </summary>
    Public Property InitializationOptions As InitializationOptions

    ''' <summary>
    ''' Devuelve o establece el contexto
    ''' </summary>
    Public Property Context As ISharedContext
    ''' <summary>
    ''' Devuelve o establece el directorio de trabajo
    ''' </summary>
    Public Property BaseDirectory As GenericPathString
    ''' <summary>
    ''' Permite ejecutar query.
    ''' </summary>
    Public Property ExecuteQueryAction As Func(Of ISydadexConsulta, DataTable)

    ''' <summary>
    ''' Indica que se está parseando tanto SQL como CML. 
    ''' Un simple SELECT * FROM tabla  también se considera parseo de cml.
    ''' 
    ''' Como el Parse() se usa tanto en parseo sql como cml, sirve como control 
    ''' para saber  si estamos en  un  proceso de parseo de SQL.
    ''' </summary>
    Public Property IsParsingCml As Boolean


    ''' <summary>
    ''' Devuelve o guarda el diccionario de tags
    ''' </summary>
    Public Property Dictionary As ExpressionDictionary


    ''' <summary>
    ''' Devuelve o guarda la colección de Datatables
    ''' </summary>
    Public Property DataTable As DataTable

    ''' <summary>
    ''' Devuelve o establece el lenguaje destino
    ''' </summary>
    Public Property OutputType As CodeType = CodeType.SQL

    ''' <summary>
    ''' Lista de Tablas utilizadas por el cml o el sql
    ''' </summary>
    Public Property TablasUtilizadas As IEnumerable(Of ITable)

    ''' <summary>
    ''' Usado para almacenar un nombre de tabla que substituye a otro.
    ''' </summary>
    Friend Rescritura As New Dictionary(Of ITable, ITable)

    Public Property DevelopExpression As Boolean = False

    ''' <summary>
    ''' Bolsa para guardar informacón arbitraria
    ''' </summary>
    Public Property Bag As New StringDictionary(Of String)

    Friend Property AtomicQuery As AtomicQuery



    Public Sub New(e As AtomicQuery)
        MyClass.New
        Me.AtomicQuery = e
    End Sub

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Si se está parseando sql. Si es False sería cml.
    ''' </summary>
    Public ReadOnly Property IsSql As Boolean
        Get
            ' IsSql and IsRenreVo never both hold. For any other CodeType both are False.
            Return OutputType = CodeType.SQL
        End Get
    End Property

    ''' <summary>
    ''' Si se está parseando renrevo. Si es False sería cml.
    ''' </summary>
    Public ReadOnly Property IsRenreVo As Boolean
        Get
            Return OutputType = CodeType.RenreVo
        End Get
    End Property

    ''' <summary>
    ''' The connection of the context, if any.
    ''' </summary>
    Public ReadOnly Property Connection As IDataSource
        Get
            Return Context?.Connection
        End Get
    End Property

    ''' <summary>
    ''' The context the code is transpiled in.
    ''' </summary>
    Public ReadOnly Property TranspileContext As ISharedContext
        Get
            Return Context
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el dialecto SQL del contexto, o SQLServer si no hay ninguno.
    ''' </summary>
    Public ReadOnly Property Dialect As SqlDialect
        Get
            ' A transpile context gives its own dialect: its connection's before the parse options'.
            If TypeOf Context Is TranspileContext Then Return DirectCast(Context, TranspileContext).SqlDialect
            ' A missing Context or ParseOptions counts as no dialect, so this gives SQLServer.
            Return IfIsNull(Context?.ParseOptions?.SqlDialect, New SqlDialect?(SqlDialect.SQLServer)).Value
        End Get
    End Property

    ''' <summary>
    ''' Each instance starts with its own list, so AddVariables on a clone leaves the original
    ''' unchanged.
    ''' </summary>
    Public Property SqlVariables As List(Of ISqlVariable) = New List(Of ISqlVariable)
    ''' <summary>
    ''' Usado para a.as.b y b.as.a
    ''' </summary>
    Public Property RenameDictionary As New StringDictionary(Of String)

    ''' <summary>
    ''' This is a single lookup using ITable's equality. A table with no entry comes back
    ''' unchanged, and the replacement table is not rewritten again.
    ''' </summary>
    Public Function ReescribeSiPuedes(t As ITable) As ITable
        If Rescritura.ContainsKey(t) Then
            Return Rescritura(t)
        End If
        Return t
    End Function

    ''' <summary>
    ''' Clone shares Dictionary, DataTable, TablasUtilizadas, Rescritura and Context with the
    ''' original, so changes to them show in both. Only SqlVariables is copied into a new list.
    ''' All other properties, Bag and RenameDictionary included, take their defaults.
    ''' </summary>
    Public Function Clone() As Config
        Return New Config() With {
                                .OutputType = Me.OutputType,
                                .Dictionary = Me.Dictionary,
                                .DataTable = Me.DataTable,
                                .AtomicQuery = Me.AtomicQuery,
                                .TablasUtilizadas = Me.TablasUtilizadas,
                                .Rescritura = Me.Rescritura,
                                .Context = Me.Context,
                                .SqlVariables = Me.SqlVariables.ToList,
                                .OnlySchema = Me.OnlySchema
                                }
    End Function

    ''' <summary>
    ''' Ejecuta la consulta
    ''' </summary>
    ''' <param name="query"></param>
    Public Function EvaluateQuery(query As ISydadexConsulta) As Object
        ' With no callback the result is Undefined.Value, not Nothing, which keeps it apart
        ' from a query that returned nothing.
        If ExecuteQueryAction Is Nothing Then
            Return Undefined.Value
        End If
        Return ExecuteQueryAction.Invoke(query)
    End Function


    Friend Sub AddVariables(vars As IEnumerable(Of ISqlVariable))
        ' A Nothing argument is ignored. Duplicate variables are not filtered out.
        If vars IsNot Nothing Then
            SqlVariables.AddRange(vars)
        End If

    End Sub
    ''' <summary>
    ''' ¿Qué hacer con los Guid
    ''' </summary>
    Public Property TratamientoDeGuids As TratamientoDeGuidsType = TratamientoDeGuidsType.None



    ''' <summary>
    ''' Genera sólo el esquema (sólo para CREATE AS TABLE).
    ''' </summary>
    Public Property OnlySchema As Boolean = False


    ''' <summary>
    ''' Unlike Dialect, any output other than SQL always gives SQLServer, whatever the context
    ''' holds.
    ''' </summary>
    Public Function ActualDialect() As SqlDialect
        If IsSql Then Return Me.Dialect
        Return SqlDialect.SQLServer
    End Function
End Class
