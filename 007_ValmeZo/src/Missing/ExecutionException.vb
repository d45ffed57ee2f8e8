Imports Sydadex.Sql

''' <summary>
''' An action could not run with what it was given (ExtensionesDeTypes.IfNullOrEmpty: no columns).
''' </summary>
Public Class ExecutionException
    Inherits SydadexException

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

End Class
