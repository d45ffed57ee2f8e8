' Maps an architecture to a platform string: X86 yields its DescriptionAttribute text and every
' other member yields AnyCPU.
Imports Sydadex.Sql

Public Module ExtensionesDeArquitecture


    <Runtime.CompilerServices.Extension> _
    Public Function Platform(arch As Architectures) As String
        If arch = Architectures.X86 Then
            Return arch.DescriptionAttribute()
        Else
            Return "AnyCPU"
        End If
    End Function
End Module
