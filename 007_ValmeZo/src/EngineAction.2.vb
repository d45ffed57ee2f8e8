''' <summary>
'''    Action that returns a value when executed
''' </summary>
''' <typeparam name="T">
'''    Value's type returned by the action
''' </typeparam>
Public MustInherit Class EngineAction(Of T)
    Inherits EngineAction

    ''' <summary>
    '''    Value that will be returned
    ''' </summary>
    Protected Property Result As T

    ''' <summary>
    '''     Ejecuta la acción y devuelve el resultado
    ''' </summary>
    Public Function [Get](engine As EngineContext) As T

        engine.Execute(Me)
        Dim value As T = Me.Result
        ' Clearing the result after reading means the action keeps no reference to the value,
        ' and the next Get starts from the default of T.
        Me.Result = Nothing
        Return value
    End Function

End Class
