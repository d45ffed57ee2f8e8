' Sets a value on a report component, naming the target member with a lambda such as Function(c)
' c.Text.
Imports System.ComponentModel
Imports System.Linq.Expressions

Public Interface IPrintableReportSetValueService
    Sub SetValue(Of T As {Class, IComponent})(component As T, exp As Expression(Of Func(Of T, Object)), value As Object)

End Interface
