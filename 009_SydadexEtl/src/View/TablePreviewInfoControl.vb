' Shows a table model's code in a read-only monospaced text box and publishes its column and row
' counts as strings. Assigning Table runs OnTableChanged through the dependency property callback.
' That method rewrites the text, sets the column count, clears the row count and then raises
' ColumnsAndRowsChanged, so listeners read values that are already updated. Project and
' SelectedView are plain dependency properties that this code only stores.
Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' Preview of the table selected in the data model: the code that declares it and its column
    ''' count. ColumnsAndRowsChanged tells when the counts change.
    ''' </summary>
    Public Class TablePreviewInfoControl
        Inherits UserControl

        Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register(NameOf(Project), GetType(Proyecto), GetType(TablePreviewInfoControl))
        ''' <summary>
        ''' WPF calls this callback only when the stored value actually changes, so assigning the
        ''' same table again does not refresh the text or raise the event.
        ''' </summary>
        Public Shared ReadOnly TableProperty As DependencyProperty = DependencyProperty.Register(NameOf(Table), GetType(ITableModel), GetType(TablePreviewInfoControl),
                                                                                                New FrameworkPropertyMetadata(Sub(d, e) DirectCast(d, TablePreviewInfoControl).OnTableChanged()))
        Public Shared ReadOnly SelectedViewProperty As DependencyProperty = DependencyProperty.Register(NameOf(SelectedView), GetType(TablePreviewInfoControlViews), GetType(TablePreviewInfoControl))
        ''' <summary>
        ''' The key stays private so only this class can set the count, while bindings and callers
        ''' read it through CurrentColumnsCount; until a table is set, it is Nothing.
        ''' </summary>
        Private Shared ReadOnly CurrentColumnsCountPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(CurrentColumnsCount), GetType(String), GetType(TablePreviewInfoControl), New FrameworkPropertyMetadata(Nothing))
        Private Shared ReadOnly CurrentRowsCountPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(CurrentRowsCount), GetType(String), GetType(TablePreviewInfoControl), New FrameworkPropertyMetadata(Nothing))

        Public Event ColumnsAndRowsChanged As EventHandler

        ''' <summary>
        ''' Created once per instance and made the control's whole content in the constructor;
        ''' OnTableChanged is the only code that writes to it.
        ''' </summary>
        Private ReadOnly CodeText As New TextBox With {.IsReadOnly = True, .FontFamily = New Media.FontFamily("Consolas"),
            .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}

        Public Sub New()
            Content = CodeText
        End Sub

        Public Property Project As Proyecto
            Get
                Return GetValue(ProjectProperty)
            End Get
            Set(value As Proyecto)
                SetValue(ProjectProperty, value)
            End Set
        End Property

        Public Property Table As ITableModel
            Get
                Return GetValue(TableProperty)
            End Get
            Set(value As ITableModel)
                SetValue(TableProperty, value)
            End Set
        End Property

        Public Property SelectedView As TablePreviewInfoControlViews
            Get
                Return GetValue(SelectedViewProperty)
            End Get
            Set(value As TablePreviewInfoControlViews)
                SetValue(SelectedViewProperty, value)
            End Set
        End Property

        Public ReadOnly Property CurrentColumnsCount As String
            Get
                Return GetValue(CurrentColumnsCountPropertyKey.DependencyProperty)
            End Get
        End Property

        Public ReadOnly Property CurrentRowsCount As String
            Get
                Return GetValue(CurrentRowsCountPropertyKey.DependencyProperty)
            End Get
        End Property

        Private Sub OnTableChanged()
            ' A table declared in the project shows its statement; any other table model only its name.
            Dim statement = TryCast(Table, StatementInfo)
            ' With two arguments, If returns the first that is not Nothing: a StatementInfo whose
            ' Instruccion is Nothing falls back to TargetTableName, and a Nothing Table leaves the
            ' box empty.
            CodeText.Text = If(statement?.Instruccion?.ToString, Table?.TargetTableName)
            ' The null-conditional chain yields Nothing, not "0", when Table or its Columns is
            ' missing; a table with 5 columns gives "5".
            SetValue(CurrentColumnsCountPropertyKey, Table?.Columns?.Count.ToString)
            ' Every table change resets the row count, because no row count is known at this
            ' point.
            SetValue(CurrentRowsCountPropertyKey, Nothing)
            RaiseEvent ColumnsAndRowsChanged(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
