Public Class SyntaxErrorException
    Inherits QueryException

    Public ReadOnly ErrorMessage As String

    Public ReadOnly ErrorLocation As Location

    Friend Sub New(msg As String, errorLocation As Location)
        ' Message carries a "Line n:" prefix. ErrorMessage keeps the bare text for callers that
        ' add their own location.
        MyBase.New($"Line {errorLocation.LineNumber}: {msg}")
        ErrorMessage = msg
        Me.ErrorLocation = errorLocation
    End Sub

    ''' <summary>
    ''' An error of the catalogue (code CSQLnnnn) with the values of its placeholders.
    ''' </summary>
    Friend Sub New(code As String, errorLocation As Location, ParamArray args As Object())
        Me.New(ErrorInfo.FormatText(If(ErrorCatalog.GetInfo(code)?.Summary, code), args), errorLocation)
    End Sub

    ''' <summary>
    ''' The script the error was found in.
    ''' </summary>
    Public Property RenreVo As String

End Class
