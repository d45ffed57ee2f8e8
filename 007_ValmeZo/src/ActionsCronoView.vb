' Lists the engine action types, one row each with action name, CLR type name, category,
' data-property flag and description; hidden actions and an extra flag column are added only when
' IncludeHiddenActions is set. Table builds its schema from EmptyTable and picks AllActionTypes or
' ActionTypes by the same flag. It looks up each description in the action properties document by
' SdlName. Because EmptyTable and Table both test IncludeHiddenActions, the is_hidden column and
' its value appear or vanish together.
Imports Sydadex.Sql

<Name("Crono$Actions")>
Public Class ActionsCronoView
    Inherits DataTableCronoView
    Implements MetadataCronoView
    Implements StableCronoView

    Public Const ViewName As String = "crono.actions"
    Public Const ActionNameColumnName As String = "action_name"
    Public Const InternalTypeNameColumnName As String = "internal_type_name"
    Public Const CategoryColumnName As String = "category"
    Public Const HasDataPropertyColumnName As String = "has_data_property"
    Public Const DescriptionColumnName As String = "description"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    <Index(0)>
    Public Property IncludeHiddenActions As Boolean = False

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim table As New DataTable()
            table.AddColumn(Of String)(ActionNameColumnName)
            table.AddColumn(Of String)(InternalTypeNameColumnName)
            table.AddColumn(Of String)(CategoryColumnName)
            table.AddColumn(Of String)(HasDataPropertyColumnName)
            ' The extra column sits just before description, and Table appends the hidden flag at
            ' the same position. The two checks must stay matched or values land in the wrong
            ' columns.
            If IncludeHiddenActions Then
                table.AddColumn(Of String)("is_hidden")
            End If
            table.AddColumn(Of String)(DescriptionColumnName)
            Return table
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim actions = EmptyTable

        Dim doc = CommonResources.ActionPropertiesDocs

        For Each actionType In If(IncludeHiddenActions, AllActionTypes, ActionTypes)
            ' Values are gathered as strings in column order; action_name is the lowercased
            ' SdlName, so an SdlName of MyAction yields myaction.
            Dim row As List(Of String) = New String() {
                    actionType.SdlName.ToLower,
                    actionType.Name,
                    actionType.GetCategory,
                    actionType.HasDataProperty
                }.ToList
            ' CStr turns the HiddenFeature check into "True" or "False" text.
            If IncludeHiddenActions Then row.Add(CStr(actionType.Implements(Of HiddenFeature)))
            ' With no doc section for the action, ?. leaves the description as Nothing instead of
            ' failing.
            row.Add(doc.Section(actionType.SdlName)?.Description)

            actions.Rows.Add(row.ToArray)
        Next

        Return actions
    End Function

    Public Shared Function AllActionTypes() As IEnumerable(Of Type)
        Return CurrentDomain.AllSdlTypes _
            .Where(Function(t) t.Inherits(Of EngineAction) AndAlso Not t.HasAttribute(Of ObsoleteAttribute)) _
            .Select(Function(t) t) _
            .OrderBy(Function(t) t.SdlName)
    End Function

    Public Shared Function ActionTypes() As IEnumerable(Of Type)
        ' Drops types that implement HiddenFeature; the default view shows only what remains.
        Return AllActionTypes.Where(Function(t) Not t.Implements(Of HiddenFeature))
    End Function

End Class
