' Edits enum properties inline through CommonPropertyTypesEditor. Double-click cycles through the
' values in the order GetEnumValues returns them, wrapping from the last back to the first. The
' display text prefers a non-empty description attribute over ToString.
Imports Sydadex.Sql

Namespace Controls

    Public Class EnumPropertyEditor
        Inherits CommonPropertyTypesEditor(Of [Enum])

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        Public Overrides Sub OnDoubleClick()
            Dim enumValues = [Property].PropertyType.GetEnumValues()
            ' Example: with values A, B, C and Value = C, IndexOf gives 2 and nextPos 3, which
            ' equals Length, so it wraps to 0 and A is set. If Value is not found, IndexOf gives
            ' -1 and nextPos 0 picks the first value.
            Dim nextPos = Array.IndexOf(enumValues, Value) + 1
            If enumValues.Length <= nextPos Then
                nextPos = 0
            End If
            Me.SetValue(enumValues(nextPos))
        End Sub

        Public Overrides Function DisplayText() As String
            Dim joder = Value?.DescriptionAttribute
            If Not joder.IsNullOrEmpty Then
                Return joder
            End If
            ' Falls back to the plain enum name, or Nothing when unset.
            Return Value?.ToString
        End Function

    End Class

End Namespace
