Namespace Paneles

    ''' <summary>
    ''' Shows an SQL text in the text panel, as <see cref="PanelRenreVo"/> shows a RenreVo code.
    ''' </summary>
    Public Class PanelSql

        Public Shared Sub ShowDialog(text As String, options As PanelRenreVoOptions)
            PanelRenreVo.ShowCode(text, options, FileExtensions.sql)
        End Sub

    End Class

End Namespace
