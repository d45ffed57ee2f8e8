' Download progress that logs each change of a tenth of the total to an optional file and aborts
' by throwing once the user has cancelled.
Imports System.Text.Json

Public Class NugetDownloadProgress
    Inherits DownloadProgress
    Public Property UserCancelled As Boolean

    Public Sub New(action As Action(Of DownloadProgress))
        MyBase.New(action)
    End Sub

    Public Property LogFile As IO.FileInfo
    Public Property LastVersionAvailable As Version

    Public Overrides Sub Report(value As Long)
        Dim oldPercentage = Math.Floor(Me.Percentage * 10)
        MyBase.Report(value)
        If Me.UserCancelled Then
            Me.WriteLog(ValmeZo.Language.Literals.DownloadCancelledByUser)
            Throw New UserCancelledException()
        End If

        ' Flooring the fraction times ten logs only when a tenth boundary is crossed; for example,
        ' going from 0.38 to 0.41 turns 3 into 4 and logs once.
        If Math.Floor(Me.Percentage * 10) <> oldPercentage Then
            Me.WriteLog(String.Format(ValmeZo.Language.Literals.DownloadedParameter, Me.Percentage.ToString("P0")))
        End If
    End Sub

    Public Overrides Sub WriteLog(text As String)
        If Me.LogFile Is Nothing Then Return
        Me.LogFile.AddLine($"{Date.Now.ToIsoFormatWithTime} {text}")
    End Sub
End Class
