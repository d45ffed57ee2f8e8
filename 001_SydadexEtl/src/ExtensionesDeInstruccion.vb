Imports ValmeZo
Imports Sydadex.Sql

Public Module ExtensionesDeInstruccion
    <System.Runtime.CompilerServices.Extension>
    Public Function GetLoad(ins As IStatement) As IEtlStatement
        If TypeOf ins Is IEtlStatement Then Return CType(ins, IEtlStatement)
        'si es un EtlStatement.Compose solo retornar si es un elemento
        Dim subinstrucciones = ins.SubInstrucciones.ToList
        Dim primera = subinstrucciones.FirstOrDefault
        ' A composite counts only if its single sub-instruction is a load.
        If TypeOf primera Is IEtlStatement AndAlso subinstrucciones.Count = 1 Then Return CType(primera, IEtlStatement)
        'además, solo retornar el primero. si se define dos veces el mismo destino , dará error igualmente, asi que obviamos ese caso para simplificar el código.
        Return Nothing
    End Function
    ''' <summary>
    ''' Depth-first, each statement before its nested ones: A containing B containing C gives A, B,
    ''' C.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Iterator Function AllInstructions(instructions As IEnumerable(Of IStatement)) As IEnumerable(Of IStatement)
        For Each i In instructions
            Yield i
            For Each i2 In i.TodasSubinstrucciones
                Yield i2
            Next
        Next
    End Function
    <Runtime.CompilerServices.Extension>
    Public Iterator Function TodasSubinstrucciones(i As IStatement) As IEnumerable(Of IStatement)
        If i Is Nothing Then Return
        For Each subi In i.SubInstrucciones
            Yield subi
            For Each todo In subi.TodasSubinstrucciones
                Yield todo
            Next
        Next
    End Function
End Module
