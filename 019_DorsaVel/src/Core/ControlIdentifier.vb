Imports System.Windows.Data

''' <summary>
''' A text box for a name the project gives to a database object or folder (Sql, bound two-way by default); DataSource
''' is the connection it belongs to, when there is one. The tool tip shows the name as the engine reads it (schema and
''' name), or why it is no valid name.
''' </summary>
Public Class ControlIdentifier
    Inherits TextBox

    Public Shared ReadOnly SqlProperty As DependencyProperty = DependencyProperty.Register(NameOf(Sql), GetType(String), GetType(ControlIdentifier),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
    Public Shared ReadOnly DataSourceProperty As DependencyProperty = DependencyProperty.Register(NameOf(DataSource), GetType(IDataSource), GetType(ControlIdentifier))

    Public Sub New()
        SetBinding(TextProperty, New Binding(NameOf(Sql)) With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
        AddHandler ToolTipOpening, Sub(s, e) ToolTip = QuotedName()
        ToolTip = String.Empty
    End Sub

    Public Property Sql As String
        Get
            Return GetValue(SqlProperty)
        End Get
        Set(value As String)
            SetValue(SqlProperty, value)
        End Set
    End Property

    Public Property DataSource As IDataSource
        Get
            Return GetValue(DataSourceProperty)
        End Get
        Set(value As IDataSource)
            SetValue(DataSourceProperty, value)
        End Set
    End Property

    Private Function QuotedName() As String
        If String.IsNullOrWhiteSpace(Sql) Then Return Sql
        Try
            Return Sql.ToIdentifier.FullName
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
