Imports System.Text.Json
Imports Sydadex.Sql

<Sql.SDL("LOV DEFINITION")>
Public Class ListOfValueDefinition
    Public Property Name As String
    Public Property RenreVo As String

    ''' <summary>
    ''' Column name of the values of the lov.
    ''' </summary>
    Public Property IdColumn As String
    ''' <summary>
    ''' Column name of the descriptions the user will see.
    ''' </summary>
    Public Property DescriptionColumn As String

    Public Property AllowMultiselect As Boolean

    Public Property DefaultValue As Object


    ''' <summary>
    ''' Runs RenreVo and maps each row to an item. A missing IdColumn becomes the first column. A
    ''' missing DescriptionColumn becomes the second column, or IdColumn when only one column
    ''' exists. These choices are written back to the definition, so later calls keep them.
    ''' </summary>
    Public Function GetItems(engine As EngineContext) As List(Of ListOfValueItem)
        Dim dt = RenreVo.ExecuteQuery(engine)
        If IdColumn Is Nothing Then
            IdColumn = dt.DataColumns.First.ColumnName
        End If
        If DescriptionColumn Is Nothing Then
            If dt.DataColumns.Count > 1 Then
                DescriptionColumn = dt.DataColumns.ElementAt(1).ColumnName
            Else
                DescriptionColumn = IdColumn
            End If
        End If
        Return dt.DataRows.Select(Function(row) New ListOfValueItem(row(IdColumn), CStr(row(DescriptionColumn)))).ToList
    End Function

    Public Function GetLov(engine As EngineContext) As ListOfValue
        ' CurrentValue starts as DefaultValue and is only typed on read, once Items are known.
        Return New ListOfValue With {.Name = Name, .AllowMultiselect = AllowMultiselect, .Items = GetItems(engine), .CurrentValue = DefaultValue}
    End Function

End Class
Public Class ListOfValue
    Public Property Name As String

    Public Property AllowMultiselect As Boolean

    Private _CurrentValue As Object

    Public Property CurrentValue As Object
        Get
            ' A deserialized JsonElement is unwrapped once and cached. Any non-null value is then
            ' passed through CreateFrom with the type of the first item.
            If TypeOf _CurrentValue Is JsonElement Then _CurrentValue = CType(_CurrentValue, JsonElement).GetScalarValue
            If _CurrentValue IsNot Nothing Then
                Return ValueType().CreateFrom(_CurrentValue, Nothing)
            End If
            Return _CurrentValue
        End Get
        Set(value As Object)
            _CurrentValue = value
        End Set
    End Property

    Public Property Items As List(Of ListOfValueItem)

    ''' <summary>
    ''' Type of the first item's value, unwrapping a JsonElement. Falls back to String when there
    ''' are no items or the first value is null.
    ''' </summary>
    Public Function ValueType() As Type
        Dim theValue = Items?.FirstOrDefault?.Value
        If TypeOf theValue Is JsonElement Then theValue = CType(theValue, JsonElement).GetScalarValue()
        If theValue Is Nothing Then Return GetType(String)
        Return theValue.GetType
    End Function

End Class
Public Class ListOfValueItem
    Private _Value As Object
    Public Property Value As Object
        Get
            Return _Value
        End Get
        Set(ByVal value As Object)
            _Value = value
        End Set
    End Property
    Public Property Description As String

    Public Sub New()

    End Sub
    Public Sub New(value As Object, description As String)
        Me.Value = value
        Me.Description = description
    End Sub

End Class
