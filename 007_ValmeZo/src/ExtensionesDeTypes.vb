' Guard that throws an ExecutionException with the given message when a column sequence is null or
' empty, and otherwise returns it unchanged.
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeTypes

    <Extension()>
    Public Function IfNullOrEmpty(columns As IEnumerable(Of ITableColumn), msg As String) As IEnumerable(Of ITableColumn)
        If columns.IsNullOrEmpty Then Throw New ExecutionException(msg)
        Return columns
    End Function

End Module
