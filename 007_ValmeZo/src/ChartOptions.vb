' Groups a chart's settings: header, legend, appearance and axes. Legend and Appearance are
' created on first read, so their getters never return Nothing, even after Nothing was assigned.
' Header and the axes stay Nothing until they are set.
Imports Sydadex.Sql

<SDL("CHART OPTIONS")>
Public Class ChartOptions

    Private _Legend As ChartLegend
    Private _Appearance As ChartAppearance

    Public Property Header As ChartHeader
    Public Overloads Property Legend As ChartLegend
        Get
            If Me._Legend Is Nothing Then
                ' A legend created here starts out visible.
                Me._Legend = New ChartLegend With
                    {
                        .Visible = True
                    }
            End If

            Return Me._Legend
        End Get
        Set(ByVal value As ChartLegend)
            Me._Legend = value
        End Set
    End Property
    Public Property Appearance As ChartAppearance
        Get
            If Me._Appearance Is Nothing Then
                Me._Appearance = New ChartAppearance
            End If
            Return Me._Appearance
        End Get
        Set(value As ChartAppearance)
            Me._Appearance = value
        End Set
    End Property
    Public Property ArgumentAxis As ArgumentAxis
    Public Property MeasureAxis As MeasureAxis
    Public Property SecondaryMeasureAxis As MeasureAxis

End Class
