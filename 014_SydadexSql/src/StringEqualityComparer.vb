''' <summary>
''' Compares strings through EsIgualA and hashes their upper-invariant form. Equal strings therefore
''' need matching upper-invariant forms, and GetHashCode throws on Nothing.
''' </summary>
Public Class StringEqualityComparer
    Implements IEqualityComparer(Of String)
    Public Overloads Function Equals(x As String, y As String) As Boolean Implements IEqualityComparer(Of String).Equals
        Return x.EsIgualA(y)
    End Function
    Public Overloads Function GetHashCode(obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
        Return obj.ToUpperInvariant.GetHashCode
    End Function
End Class
