''' <summary>
''' Raised for a wrong password, always with one fixed message and no inner exception.
''' </summary>
Public Class BadPasswordException
    Inherits SydadexException

    Public Sub New()
        MyBase.New("Password incorrecto.")
    End Sub

End Class
