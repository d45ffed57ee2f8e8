Namespace Controls

    ''' <summary>
    ''' Base of the backstage panels of a program's file menu (new, open): a panel asks its window
    ''' to close the open file before it puts another one in its place.
    ''' </summary>
    Public Class PanelArchivo
        Inherits UserControl

        ''' <summary>
        ''' The window must close the open file.
        ''' </summary>
        Public Event CerrarArchivo As EventHandler

        Protected Sub RaiseCerrarArchivo()
            RaiseEvent CerrarArchivo(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
