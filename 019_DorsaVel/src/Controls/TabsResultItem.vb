Namespace Controls

    ''' <summary>
    ''' A tab of <see cref="TabsResult"/>: the three fixed ones (SQL, Messages, Result) or a custom one made for a
    ''' piece of data (<see cref="CreateFromData"/>, the key <see cref="TabsResult.AddCustomTab"/> was given).
    ''' </summary>
    Public Class TabsResultItem

        Public Shared ReadOnly Property SQL As New TabsResultItem("SQL", Nothing)
        Public Shared ReadOnly Property Messages As New TabsResultItem("Messages", Nothing)
        Public Shared ReadOnly Property Result As New TabsResultItem("Result", Nothing)

        Private Sub New(name As String, data As Object)
            Me.Name = name
            Me.Data = data
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Data As Object

        Public ReadOnly Property IsCustom As Boolean
            Get
                Return Data IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' The custom tab keyed by data.
        ''' </summary>
        Public Shared Function CreateFromData(data As Object) As TabsResultItem
            Return New TabsResultItem(If(data?.ToString, String.Empty), data)
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other = TryCast(obj, TabsResultItem)
            If other Is Nothing Then Return False
            If IsCustom OrElse other.IsCustom Then Return Object.Equals(Data, other.Data)
            Return Name = other.Name
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return If(IsCustom, Data.GetHashCode, Name.GetHashCode)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class

End Namespace
