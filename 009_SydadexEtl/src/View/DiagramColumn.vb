' Shows an ISydadexColumn as an icon plus text in a diagram. Setting Column copies the column's
' alias into Text and picks an icon from its expression: a measure whose text contains "sum(" gets
' a summary image, and any other measure gets a function image.
Imports System.Windows
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls

Namespace Sydadex.Etl.View

    Public Class DiagramColumn
        Inherits ImagenConTexto
        ''' <summary>
        ''' Overrides the inherited ImageSize default to 16.0 and the KeepImageSpace default to True
        ''' for this type only, so instances need no explicit settings.
        ''' </summary>
        Shared Sub New()
            ImageSizeProperty.OverrideMetadata(GetType(DiagramColumn), New FrameworkPropertyMetadata(16.0))
            KeepImageSpaceProperty.OverrideMetadata(GetType(DiagramColumn), New FrameworkPropertyMetadata(True))
        End Sub

        Public Shared ReadOnly ColumnProperty As DependencyProperty = DependencyProperty.Register(
            "Column",
            GetType(ISydadexColumn),
            GetType(DiagramColumn),
            New FrameworkPropertyMetadata(New PropertyChangedCallback(AddressOf OnColumnChanged)))

        Public Property Column As ISydadexColumn
            Get
                Return GetValue(ColumnProperty)
            End Get

            Set(value As ISydadexColumn)
                SetValue(ColumnProperty, value)
            End Set
        End Property

        Private Shared Sub OnColumnChanged(dc As DiagramColumn, e As DependencyPropertyChangedEventArgs)
            dc.Text = dc.Column?.Alias
            Dim e1 = dc.Column?.Expression
            ' A null Column, or a column with no expression, clears the icon. When Column is null,
            ' the null-conditional above has already set Text to Nothing.
            If e1 Is Nothing Then
                dc.ImageSource = Nothing
                Return
            End If

            If e1.IsMeasure Then
                ' The text is lowercased first, so "SUM(x)" and "Sum(x)" both match, while
                ' "COUNT(x)" falls through to the function icon.
                If e1.RenreVo.ToLower.Contains("sum(") Then
                    dc.ImageSource = DXFunctions.LoadGreyScaleDxImage("Data", "Summary_16x16.png")
                Else
                    dc.ImageSource = Recursos.BitmapImage("/Resources/img/16x16/function.png")
                End If
            End If
        End Sub

    End Class

End Namespace
