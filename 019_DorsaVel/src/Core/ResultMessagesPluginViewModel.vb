''' <summary>
''' Which messages of the shown run the Messages tab of a <see cref="Controls.TabsResult"/> lists besides those
''' written to it: the run's own result line (ShowWriteMessage) and the messages logged while it ran
''' (ShowProcessMessages).
''' </summary>
Public Class ResultMessagesPluginViewModel
    Public Property ShowWriteMessage As Boolean = True
    Public Property ShowProcessMessages As Boolean = True
End Class
