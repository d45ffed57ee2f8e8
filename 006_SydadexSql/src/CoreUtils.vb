''' <summary>
''' Defines a message value carrying text, a severity of information, warning or error, its source,
''' an exception and an arbitrary attached value.
''' </summary>
Public Module CoreUtils

    Public Enum CoreMessageType

        [Information]

        [Warning]

        [Error]

    End Enum

    Public Structure CoreMessage

        Public Property Message As String

        Public Property Type As CoreMessageType

        Public Property Source As String

        Public Property Exception As Exception

        Public Property Value As Object

    End Structure

End Module
