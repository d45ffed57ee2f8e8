' A named, switchable filter expression tagged QUERY FINAL FILTER, declared enabled by default.
#Region "Imports"

Imports Sydadex.Sql

#End Region

<SDL("QUERY FINAL FILTER")>
<DontSerializeDefaultProperties>
Public Interface IFinalFilter

    <DontSerializeEmpty>
    Property Name As String

    Property Expression As IExpression

    <DefaultValue(True)>
    Property IsEnabled As Boolean

End Interface
