' Runs the action on each item in enumeration order. Changing the collection inside the action
' makes the enumeration throw.
Imports System.Runtime.CompilerServices
Imports System.Collections.ObjectModel

Public Module ExtensionesDeObservableCollection

    <Runtime.CompilerServices.Extension()>
    Public Sub ForEach(Of TSource)(ByVal collection As ObservableCollection(Of TSource), ByVal action As Action(Of TSource))
        For Each item In collection
            action.Invoke(item)
        Next
    End Sub

End Module
