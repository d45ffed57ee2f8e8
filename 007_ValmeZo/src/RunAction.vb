Imports Sydadex.Sql

''' <summary>
''' <see cref="EngineAction">Engine action</see> intended to execute a <see cref="RunStatement">RUN statement</see>.
''' </summary>
<SDL("RUN"), Category("Ejecución")>
Public Class RunAction
    Inherits EngineAction
    Implements HiddenFeature

    Sub New()
    End Sub

    ''' <summary>
    ''' Cronofile that will be run.
    ''' </summary>
    Public Property File As IO.FileInfo
    Sub New(runStm As RunStatement)
        ' The file path is taken from the RUN statement's file name.
        Me.File = runStm.FileName.ToFileInfo
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Me.SubActions.Execute(engine)
    End Sub

    Public Overrides Function ToString() As String
        Return $"RUN {File.Name}".NoTranslate
    End Function

    ''' <summary>
    ''' The whole file is deserialized into a single action, which becomes the only sub-action that
    ''' Invoke runs.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        Yield Me.File.SydadexDeserializeAction
    End Function
End Class
