Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeEnumerable

    ''' <summary>The first item of the sequence that is a T, or Nothing (beside FirstNotNull: also for non-generic collections).</summary>
    <Extension> Public Function FirstOrDefaultOfType(Of T)(items As IEnumerable) As T
        Return items.EmptyIfNull.OfType(Of T).FirstOrDefault
    End Function

End Module
