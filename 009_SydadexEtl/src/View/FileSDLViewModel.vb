' Serves as the view model for SDL files, exposing the base file read as FileSDL. Texto reads that
' file's text and sends writes through the base PropertyChangeHandler.
Imports System.ComponentModel
Imports CronoEtl.Models
Imports ValmeZo
Imports ValmeZo.Interfaces
Imports DralaZa
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class FileSDLViewModel
    Inherits FileViewModel

    Public ReadOnly Property FileSDL As DorsaVel.ReadFileOutput
        Get
            Return Me.File
        End Get
    End Property
    ''' <summary>
    ''' Get and Set use different sources: Get reads FileSDL.Text, while Set goes only through
    ''' PropertyChangeHandler.SetValue.
    ''' </summary>
    Public Property Texto As SqlString
        Get
            Return FileSDL.Text
        End Get
        Set(value As SqlString)
            MyBase.PropertyChangeHandler.SetValue(value)
        End Set
    End Property

    Public Sub New(editor As IEditor, file As ReadFileOutput, app As App)
        MyBase.New(editor, file, app)
    End Sub
End Class
End Namespace
