' A modal editor for an ApiCatalogDefinition's location. The shared ShowDialog builds a
' fixed-height panel bound to the definition, and GuardarCambios will not save while Location is
' empty.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class PanelApiCatalogDefinition
    <ModelProperty>
    Public Property Location As String

    Private Sub New(catDef As ApiCatalogDefinition)
        MyBase.New(Literals.Catalog)
        InitializeComponent()
        MyBase.StartSize = New Size(500, MyBase.MinHeight)
        MyBase.IsHeightSizable = False
        MyBase.AcceptIconVisible = False
        MyBase.EstablecerViewModel(catDef,False)
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' Only emptiness is checked here; whether the location points anywhere usable is not
        ' checked before the base save.
        If Location.IsNullOrEmpty Then
            BoxWarning(Literals.YouMustSpecifyAValidLocation)
            Return False
        End If

        Return MyBase.GuardarCambios()
    End Function

    Public Overloads Shared Function ShowDialog(catDef As ApiCatalogDefinition) As Boolean
        Return New PanelApiCatalogDefinition(catDef).ShowDialog
    End Function
End Class
End Namespace
