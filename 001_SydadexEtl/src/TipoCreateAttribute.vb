Imports Sydadex.Sql

''' <summary>
''' The statement types a StatementInfo kind is built from: SydadexFile lists a file's statements of
''' those types as that kind.
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=False)>
Public Class TipoCreateAttribute
    Inherits Attribute

    Public ReadOnly Property Tipos As InstructionType()

    Public Sub New(ParamArray tipos As InstructionType())
        Me.Tipos = tipos
    End Sub

    Public Function Contains(tipo As InstructionType) As Boolean
        Return Tipos.Contains(tipo)
    End Function
End Class
