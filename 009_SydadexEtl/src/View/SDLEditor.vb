Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel.Controls.ObjectEditor

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' Editor of an SDL file (a job): its object in a property editor (view SDL) and its text (view SQL).
    ''' The text is read into the object when it changes; UpdateSQLFromSDLObject writes the edited
    ''' object back into the text.
    ''' </summary>
    Public Class SDLEditor
        Inherits UserControl

        Public Shared ReadOnly SQLProperty As DependencyProperty = DependencyProperty.Register(NameOf(SQL), GetType(String), GetType(SDLEditor),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) DirectCast(d, SDLEditor).OnSqlChanged()))

        Private ReadOnly ObjectView As New ObjectEditorView
        Private Updating As Boolean

        Public Sub New()
            Dim textBox As New TextBox With {.AcceptsReturn = True, .AcceptsTab = True, .FontFamily = New Media.FontFamily("Consolas"),
                .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}
            textBox.SetBinding(TextBox.TextProperty, New Binding(NameOf(SQL)) With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            ' One tab per SDLEditorViews value, in its order; the file's view model (SelectedView) picks one.
            Dim tabs As New TabControl
            tabs.Items.Add(New TabItem With {.Header = SDLEditorViews.SQL.ToString, .Content = textBox})
            tabs.Items.Add(New TabItem With {.Header = SDLEditorViews.SDL.ToString, .Content = New ScrollViewer With {.Content = ObjectView}})
            tabs.SetBinding(TabControl.SelectedIndexProperty, New Binding("SelectedView") With {.Mode = BindingMode.OneWay})
            Content = tabs
        End Sub

        ''' <summary>
        ''' The context the job runs in (its connection and declarations).
        ''' </summary>
        Public Property EngineContext As EngineContext

        ''' <summary>
        ''' The SDL text of the object.
        ''' </summary>
        Public Property SQL As String
            Get
                Return GetValue(SQLProperty)
            End Get
            Set(value As String)
                SetValue(SQLProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The object the text describes; Nothing while the text is not valid SDL.
        ''' </summary>
        Public ReadOnly Property SDLObject As Object
            Get
                Return ObjectView.Instance
            End Get
        End Property

        Private Sub OnSqlChanged()
            If Updating Then Return
            Dim obj As Object = Nothing
            Try
                obj = SQL.RemoveYamlHeader.SydadexDeserialize
            Catch
                ' Text that is not (yet) valid SDL leaves the object view empty.
            End Try
            ObjectView.Instance = obj
        End Sub

        ''' <summary>
        ''' A new job of the type, written as the text.
        ''' </summary>
        Public Sub CreateNewSDLObject(jobType As Type)
            Dim obj = Activator.CreateInstance(jobType)
            ObjectView.Instance = obj
            SetSqlFromObject(obj)
        End Sub

        ''' <summary>
        ''' Writes the edited object into the text.
        ''' </summary>
        Public Sub UpdateSQLFromSDLObject()
            If SDLObject IsNot Nothing Then SetSqlFromObject(SDLObject)
        End Sub

        Private Sub SetSqlFromObject(obj As Object)
            Updating = True
            Try
                SQL = obj.SydadexSerialize
            Finally
                Updating = False
            End Try
        End Sub

    End Class

End Namespace
