Imports System.Windows.Controls

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' The bar above the tabs of the project panels (new project, project properties, table model name). The panels
    ''' give it no content or commands, so it is an empty content control in its plainest working form.
    ''' </summary>
    Public Class ViewCommandBarModelMain
        Inherits ContentControl
    End Class

End Namespace
