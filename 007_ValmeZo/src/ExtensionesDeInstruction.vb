' Extensions that turn parsed instructions into engine objects and join instruction text. IsAction
' checks whether an instruction wraps a value of a given type, and ToAction extracts it. ToAction
' also reads DeclareObjectStm values, which IsAction never reports.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Sydadex.Sql

Public Module ExtensionesDeInstruction

    <Extension()>
    Public Function ToAction(Of T)(i As IInstruccion) As T

        If TypeOf i Is GenericObjectStm Then
            Dim g As GenericObjectStm = DirectCast(i, GenericObjectStm)
            ' CType fails when the value is not a T. Other instruction kinds give Nothing, the
            ' default of T, e.g. 0 for Integer.
            Return CType(g.Value(), T)

        ElseIf TypeOf i Is DeclareObjectStm Then
            Dim d As DeclareObjectStm = DirectCast(i, DeclareObjectStm)
            Return CType(d.Value, T)

        End If

        Return Nothing
    End Function

    <Extension()>
    Public Function IsAction(Of T)(i As IInstruccion) As Boolean

        If TypeOf i Is GenericObjectStm Then

            Dim g As GenericObjectStm = DirectCast(i, GenericObjectStm)
            ' Only GenericObjectStm is tested; every other kind gives False.
            Return TypeOf g.Value() Is T

        End If

        Return False
    End Function

    <Extension()>
    Public Function Zip(instrucciones As IEnumerable(Of IInstruccion)) As String

        Dim result As New StringBuilder
        For Each linea As IInstruccion In instrucciones
            ' Each instruction's RenreVo is followed by a blank line, and the joined text goes
            ' through the string Zip extension.
            result.AppendLine(linea.RenreVo)
            result.AppendLine()
        Next
        Return result.ToString.Zip()
    End Function

End Module
