' Pairs a data panel with the name of its catalog and resolves that catalog by name, only when
' needed, before producing the panel's display.
Imports Sydadex.Sql

Public Class DisplayPanel
    Implements IDisplayPanel

    ''' <summary>
    ''' Determine the catalog in wich the panel follows.
    ''' </summary>
    Public Property CatalogName As String Implements IDisplayPanel.CatalogName

    ''' <summary>
    ''' The panel itself.
    ''' </summary>
    Public Property Panel As DataPanel Implements IDisplayPanel.Panel

    Public Sub New()

    End Sub

    Public Function GetDevExpressPanel(opt As MarkdownOptions, engine As EngineContext) As Common.IDisplay
        ' The lookup happens only when the panel has no catalog yet. Its result is stored before
        ' the null check, so an unknown name throws with that name in the message.
        If Me.Panel.Catalogo Is Nothing Then
            Dim catalogo = engine.GetCatalogByName(Me.CatalogName)
            Me.Panel.Catalogo = catalogo
            If catalogo Is Nothing Then Throw New CronoException(String.Format(Language.Literals.CatalogNotFoundParameterBetweenParentheses, Me.CatalogName))
        End If
        Return Me.Panel.GetDevExpressPanel(opt, engine)
    End Function

End Class
