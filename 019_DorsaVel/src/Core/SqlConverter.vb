Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Markup

''' <summary>
''' A converter written in XAML as {SqlConverter Mode}: turns the name of a table into the SQL that Mode names
''' (IUsoBD.SelectAll: every row and column of the table). Object1 is the context it is used in (ContextoVisual.Current).
''' </summary>
Public Class SqlConverter
    Inherits MarkupExtension
    Implements IValueConverter

    Public Sub New()
    End Sub

    Public Sub New(mode As String)
        Me.Mode = mode
    End Sub

    Public Property Mode As String
    Public Property Object1 As Object

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me
    End Function

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim name = TryCast(value, String)
        If String.IsNullOrWhiteSpace(name) Then Return Nothing
        Select Case If(Mode, String.Empty).Split("."c).Last
            Case "SelectAll"
                Return name.ToIdentifier.SelectAllSql
            Case Else
                Throw New NotSupportedException(Mode)
        End Select
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function

End Class
