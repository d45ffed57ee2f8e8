''' <summary>
''' Represents one line of a diff hunk with its status and line numbers. Added lines carry only
''' ResultLineNumber, deleted lines only OriginalLineNumber, and normal lines both.
''' </summary>
Public Class GitHunkLine
    Public ReadOnly Property Text As String
    Public ReadOnly Property OriginalLineNumber As Integer?
    Public ReadOnly Property ResultLineNumber As Integer?
    Public ReadOnly Property Status As GitLineStatus

    Sub New(text As String, originalLineNumber As Integer, resultLineNumber As Integer)
        Me.Text = text

        ' "+x" becomes Added with text "x", and "-x" becomes Deleted. Anything else, including an
        ' empty string, stays Normal with its text unchanged.
        Select Case Me.Text.FirstOrDefault
            Case "+"
                Me.Status = GitLineStatus.Added
                Me.ResultLineNumber = resultLineNumber
            Case "-"
                Me.Status = GitLineStatus.Deleted
                Me.OriginalLineNumber = originalLineNumber
            Case Else
                Me.Status = GitLineStatus.Normal
                Me.OriginalLineNumber = originalLineNumber
                Me.ResultLineNumber = resultLineNumber
        End Select
        If Me.Status <> GitLineStatus.Normal Then
            Me.Text = Me.Text.Substring(1)
        End If
    End Sub

    Sub New(text As String, linenumber As Integer, status As GitLineStatus)
        Me.Text = text
        Me.Status = status
        ' Any status other than Added, including Normal, stores the number as the original line.
        If status = GitLineStatus.Added Then
            ResultLineNumber = linenumber
        Else
            OriginalLineNumber = linenumber
        End If
    End Sub


End Class
