' Modal panel for editing a list of SqlVariable. Show builds the panel over a clone of the given
' variables and shows it in a window. When MostrarVentana returns True, Show returns the panel's
' collection. Otherwise it returns the caller's original sequence unchanged. The catalog is kept
' for the panel's view.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports DralaZa
Imports Sydadex.Sql
Imports DorsaVel.Paneles

Namespace RestApi

Public Class PanelApiVariableManager
    Inherits PanelBase
    Public ReadOnly Property ApiVariables As ObservableCollection(Of SqlVariable)
    Public ReadOnly Property Catalog As ICommonCatalog

    ''' <summary>
    ''' Private, so the panel is reached only through Show.
    ''' </summary>
    Private Sub New(variables As IEnumerable(Of SqlVariable), cat As ICommonCatalog)
        MyBase.New(literals.NetworkCredentials)
        InitializeComponent()
        _Catalog = cat
        ' A Nothing input becomes an empty collection, so the panel always has a list to edit.
        _ApiVariables = New ObservableCollection(Of SqlVariable)(variables.EmptyIfNull.CronoClone())
        Me.StartSize = New Size(300, 400)
        Me.DataContext = New Clon(Me)
        Me.CerrarSinPreguntar = True
        Me.AcceptIconVisible = False
    End Sub

    Public Shared Function Show(variables As IEnumerable(Of SqlVariable), cat As ICommonCatalog) As IEnumerable(Of SqlVariable)
        Dim panel As New PanelApiVariableManager(variables, cat)
        If VentanaBase.MostrarVentana(panel) Then
            Return panel.ApiVariables
        Else
            ' On cancel the original argument is returned as given, including Nothing.
            Return variables
        End If
    End Function

End Class

Public Enum PanelApiDataViews
    Definition
    Advanced
End Enum


End Namespace
