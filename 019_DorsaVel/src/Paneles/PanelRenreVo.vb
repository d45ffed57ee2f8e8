Namespace Paneles

    ''' <summary>
    ''' Shows a RenreVo code in the text panel (read-only or not, as the options say), with a command that saves it to a
    ''' .sql file when AllowSaveFile.
    ''' </summary>
    Public Class PanelRenreVo

        Public Shared Sub ShowDialog(text As String, options As PanelRenreVoOptions)
            ShowCode(text, options, FileExtensions.sql)
        End Sub

        Friend Shared Sub ShowCode(text As String, options As PanelRenreVoOptions, ext As FileExtensions)
            options = If(options, New PanelRenreVoOptions)
            If options.AllowSaveFile Then options.AddSaveCommand(text, ext)
            PanelTexto.Show(text, options)
        End Sub

    End Class

End Namespace
