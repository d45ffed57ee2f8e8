' Writes a property on a component, chosen by a lambda that selects it such as Function(c) c.Text.
' The lambda body is unwrapped to a MemberExpression, and the write goes through that member's
' PropertyInfo.
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Reflection

Public Class PrintableReportSetValueService
    Implements IPrintableReportSetValueService

    Public Sub SetValue(Of T As {Class, IComponent})(component As T, exp As Expression(Of Func(Of T, Object)), value As Object) Implements IPrintableReportSetValueService.SetValue
        Dim a As MemberExpression = Nothing
        ' A conversion to Object wraps the member in a UnaryExpression. An invoked inner lambda is
        ' unwrapped to that same shape. Any other body shape raises NotImplementedException.
        If TypeOf exp.Body Is UnaryExpression Then
            a = CType(CType(exp.Body, UnaryExpression).Operand, MemberExpression)
        ElseIf TypeOf exp.Body Is MemberExpression Then
            a = CType(exp.Body, MemberExpression)
        ElseIf TypeOf exp.Body Is InvocationExpression Then
            a = CType(CType(CType(CType(exp.Body, InvocationExpression).Expression, LambdaExpression).Body, UnaryExpression).Operand, MemberExpression)
        Else
            Throw New NotImplementedException
        End If
        CType(a.Member, PropertyInfo).SetValue(component, value)
    End Sub

End Class
