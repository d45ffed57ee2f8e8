''' <summary>
''' Tracks download progress: each Report stores the byte count in Downloaded and then invokes the
''' optional callback with this object, so the callback reads updated values.
''' </summary>
Public Class DownloadProgress
	Implements IProgress(Of Long), SimpleLog

	Private ReadOnly Action As Action(Of DownloadProgress)

	Public Sub New()
	End Sub
	Public Sub New(action As Action(Of DownloadProgress))
		Me.Action = action
	End Sub
	Public Property ContentLength As Long?
	Public Property Downloaded As Long

	Public Overridable Sub Report(value As Long) Implements IProgress(Of Long).Report
		Downloaded = value
		Action?.Invoke(Me)
	End Sub

	''' <summary>
	''' This is a fraction, not a percent: 250 of 1000 bytes gives 0.25, and an unknown or zero
	''' ContentLength gives 0.
	''' </summary>
	Public ReadOnly Property Percentage As Double
		Get
			If ContentLength.HasValue Then
				If ContentLength.Value > 0 Then
					Return Downloaded / ContentLength.Value
				End If
			End If
			Return 0.0
		End Get
	End Property

	Public Overridable Sub WriteLog(text As String) Implements SimpleLog.WriteLog
	End Sub
End Class
