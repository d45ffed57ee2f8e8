''' <summary>
''' Turns OrderMode.Asc and Desc into the SQL keywords ASC and DESC, and any other value into an
''' empty string.
''' </summary>
Public Module ExtensionesDeOrderMode
    <System.Runtime.CompilerServices.Extension>
    Public Function RenreVo(ByVal order As OrderMode) As String
        Select Case order
            Case OrderMode.Asc : Return "ASC"
            Case OrderMode.Desc : Return "DESC"
            Case Else : Return String.Empty
        End Select
    End Function
End Module
