''' <summary>
''' Defines exception types that carry a message, several of them formatted in Spanish, on top of
''' the base classes CronoException, QueryException and ParserException. Every constructor here only
''' builds or forwards a message, with an inner exception in the two-argument forms.
''' </summary>
Public Class CrossJoinException
    Inherits CronoException

    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub
End Class

Friend Class TableNotFoundException
    Inherits CronoException

    Sub New(tableName As String)
        ' The missing table's name is embedded in the message through String.Format's {0} slot.
        MyBase.New(String.Format("No existe la tabla en el catálogo: {0}", tableName))
    End Sub

End Class

Public Class UnknownSdlType
    Inherits CronoException

    Public Sub New(message As String)
        MyBase.New($"Tipo de objeto no reconocido: {message}")
    End Sub

End Class

Public Class RecursiveException
    Inherits CronoException

    Sub New(message As String)
        MyBase.New(message)
    End Sub

    Sub New(message As String, ex As Exception)
        ' A False flag goes to CronoException along with the inner exception; its effect is
        ' decided by that base constructor.
        MyBase.New(message, ex, False)
    End Sub
End Class


<Serializable()>
Public Class ObjetosIncompatiblesException
    Inherits QueryException

    Public Sub New(ByVal message As String)
        ' Nothing is passed as the inner exception, so this form matches the two-argument overload
        ' with no cause.
        MyBase.New(message, Nothing)
    End Sub

    Public Sub New()
        MyBase.New("Objetos incompatibles.", Nothing)
    End Sub

    Public Sub New(ByVal message As String,
                    ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class

Public Class ObsoleteException
    Inherits CronoException

    Sub New(msg As String)
        MyBase.New(msg)
    End Sub

End Class

<Serializable()>
Public Class NotSingleStatementException
    Inherits ParserException

    ''' <summary>
    ''' Friend, so this exception can only be constructed inside its own assembly.
    ''' </summary>
    Friend Sub New()
        MyBase.New("El código RenreVo no contiene una instrucción válida")
    End Sub

End Class
