' Provides the abstract base for file editor tabs. It exposes Text and IsReadOnly as dependency
' properties and forwards the file and modified state to the FileViewModel held in DataContext. It
' also reacts to the editor control's events. Subclasses implement Inicializar, which the base
' constructor calls and which assigns Editor. Subclasses set DataContext themselves.
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls

Namespace Sydadex.Etl.View
    Public MustInherit Class FileEditorBase
        Inherits TabBase
        Implements IFileEditor

        ''' <summary>
        ''' Called from the base constructor before the derived constructor body and its field
        ''' initializers run. It must not depend on state those set up.
        ''' </summary>
        Public MustOverride Sub Inicializar()


        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(FileEditorBase))
        Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register("IsReadOnly", GetType(Boolean), GetType(FileEditorBase))

        Public Property Text As String
            Get
                Return GetValue(TextProperty)
            End Get
            Set(value As String)
                SetValue(TextProperty, value)
            End Set
        End Property

        Public Property IsReadOnly As Boolean
            Get
                Return GetValue(IsReadOnlyProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsReadOnlyProperty, value)
            End Set
        End Property

        Public Overrides Function EstaModificado() As Boolean
            Return ViewModel().Modificado
        End Function

#Region "Editor"
        ''' <summary>
        ''' Because the field is WithEvents, assigning a new control moves the Handles subscriptions
        ''' below to that control.
        ''' </summary>
        Protected Friend WithEvents Editor As EditorRenreVo

#End Region
        Friend Event CursorMovido()
        Public ReadOnly Property File As IO.FileInfo Implements IFileEditor.File
            Get
                Return ViewModel().FileInfo
            End Get
        End Property
        Private Function ViewModel() As FileViewModel
            Return DataContext
        End Function


        Protected ReadOnly App As App

        Public Sub New(read As Wpf.ReadFileOutput, app As App)
            Me.App = app
            Inicializar()
        End Sub

        Private Sub ActualizarLineaSeleccionada() Handles Me.Loaded
        End Sub
        Public Sub IrALinea(num As Integer)
            If Editor IsNot Nothing Then
                Editor.GoToLine(num)
                Editor.Focus()
            End If
        End Sub
        ''' <summary>
        ''' Tabs without a backing file are not saved.
        ''' </summary>
        Public Overrides Function DebeGuardarse() As Boolean
            Return File IsNot Nothing
        End Function
        Public Function Extension() As String
            ' Gives the upper-cased extension, for example ".MD", or Nothing when there is no
            ' file.
            Return If(File IsNot Nothing, File.Extension.ToUpperInvariant(), Nothing)
        End Function
        ''' <summary>
        ''' The IsLoaded check keeps changes raised before the tab is loaded from touching the view
        ''' model flag.
        ''' </summary>
        Private Sub markdownEditor_ModifiedChanged(sender As Object, e As EventArgs) Handles Editor.ModifiedChanged
            If IsLoaded Then
                ViewModel.Modificado = Editor.Source.Modified
            End If
        End Sub

        ''' <summary>
        ''' Every source state change is reported as CursorMovido to listeners.
        ''' </summary>
        Private Sub markdownEditor_SelectionCahnged() Handles Editor.SourceStateChanged
            RaiseEvent CursorMovido()
        End Sub

        ''' <summary>
        ''' Shows the generating-file process on App and asks its clone to refresh bound properties.
        ''' </summary>
        Public Sub OnExportStarted(sender As Object, e As EventArgs)
            App.ProcessName = Literals.GeneratingFile
            App.ProcessProgress = -1
            CType(App, IClonado).Clon.NotifySomePropertiesMightHaveChanged()
        End Sub

        Public Sub OnExportFinished(sender As Object, e As EventArgs)
            App.ProcessName = Nothing
            CType(App, IClonado).Clon.NotifySomePropertiesMightHaveChanged()
        End Sub

        Public Overrides Function ToString() As String
            ' Uses ?. so an empty title is printed when DataContext holds no view model.
            Return $"{MyBase.ToString}: {ViewModel()?.Titulo}"
        End Function
    End Class
End Namespace
