Imports System.Reflection
Imports System.Windows.Media
Imports ValmeZo
Imports DorsaVel

Namespace Sydadex.Etl
''' <summary>
''' The icons an <see cref="ImageAttribute"/> gives a class (the data source types) or an enum member
''' (<see cref="ExecutionStatus"/>). Nothing when the attribute or that size is missing.
''' </summary>
Public Module ExtensionesDeImageAttribute

    <Runtime.CompilerServices.Extension>
    Public Function Image16(type As Type) As ImageSource
        Return ToImage16(type?.GetCustomAttribute(Of ImageAttribute)(True))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Image32(type As Type) As ImageSource
        Dim img = type?.GetCustomAttribute(Of ImageAttribute)(True)?.Image32
        Return If(img.HasValue, img.Value.ToImageSource, Nothing)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Image16(status As ExecutionStatus) As ImageSource
        Return ToImage16(GetType(ExecutionStatus).GetField(status.ToString)?.GetCustomAttribute(Of ImageAttribute))
    End Function

    Private Function ToImage16(attribute As ImageAttribute) As ImageSource
        Dim img = attribute?.Image16
        Return If(img.HasValue, img.Value.ToImageSource, Nothing)
    End Function

End Module
End Namespace
