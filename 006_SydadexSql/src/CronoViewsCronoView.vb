<Name("crono$crono_views")>
Public Class CronoViewsCronoView
    Inherits DataTableCronoView
    Implements StableCronoView, MetadataCronoView

    ''' <summary>
    ''' One row per concrete ICronoView type, in CronoViewsTypes order; the Rows.Add arguments must
    ''' stay in the same order as these columns.
    ''' </summary>
    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim dt As New DataTable
        dt.AddColumn(Of String)("schema_name")
        dt.AddColumn(Of String)("view_name")
        dt.AddColumn(Of String)("full_name")
        dt.AddColumn(Of String)("category")
        dt.AddColumn(Of Boolean)("is_stable")
        dt.AddColumn(Of String)("assembly")

        For Each viewType In CronoViewsTypes
            Dim viewName = viewType.GetName
            ' Names have the form schema$view; the text before the first "$" becomes the
            ' lowercased schema. A name with no "$" gives the same text for schema and view.
            Dim schemaName = viewName.Split("$").First.ToLower
            ' For example, "Crono$time_zones" gives schema "crono" and view "time_zones".
            Dim name = ToSecureLower(viewName.Split("$").Last)
            Dim fullName = String.Format("{0}.{1}", schemaName, name)
            ' is_stable depends only on the StableCronoView marker interface.
            Dim isStable = viewType.Implements(Of StableCronoView)

            Dim category As String = Language.GetCronoViewCategory(viewType).ToString

            Dim assemblyName = viewType.Assembly.AssemblyName

            dt.Rows.Add(schemaName, name, fullName, category, isStable, assemblyName)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Convierte a minúscula la primera letra de un nombre, salvo que el resto
    ''' contenga mayúsculas (acrónimos), en cuyo caso se devuelve tal cual.
    ''' </summary>
    ''' <param name="name">Nombre original.</param>
    ''' <returns>Nombre procesado.</returns>
    Private Shared Function ToSecureLower(name As String) As String
        ' For example, "Dates" becomes "dates", "IndexColumns" stays unchanged because a second
        ' capital is present, and "x" becomes "x".
        If String.IsNullOrEmpty(name) Then Return name

        ' Si la longitud es menor a 2, simplemente usar ToLower.
        If name.Length < 2 Then
            Return name.ToLower()
        End If

        ' Se comprueba si la primera letra está en mayúscula.
        Dim primeraEsMayuscula As Boolean = Char.IsUpper(name(0))
        ' Se comprueba que el resto de caracteres (excepto el primero) NO estén en mayúscula.
        Dim restoNoMayusculas As Boolean = name.Skip(1).All(Function(c) Not Char.IsUpper(c))

        ' Condición: primera letra en mayúscula y ninguna otra en mayúscula
        If primeraEsMayuscula AndAlso restoNoMayusculas Then
            ' Se toma el primer carácter, se convierte a minúscula y se une con el resto sin modificar.
            Return name(0).ToString.ToLower & name.Substring(1)
        Else
            ' Para nombres que no siguen el patrón (por ejemplo, con acrónimos) se devuelve el nombre tal cual.
            Return name
        End If
    End Function

    ''' <summary>
    ''' Sorting is by category text only; views in the same category keep the order in which
    ''' ConcreteTypes returns them, because OrderBy is stable.
    ''' </summary>
    Friend Shared ReadOnly Property CronoViewsTypes() As IEnumerable(Of Type)
        Get
            Return GetType(ICronoView).ConcreteTypes.
                Select(Function(viewType) viewType).
                OrderBy(Function(viewType) Language.GetCronoViewCategory(viewType).ToString)
        End Get
    End Property

End Class
