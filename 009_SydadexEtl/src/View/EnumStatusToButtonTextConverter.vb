Imports System.Globalization
Imports System.Windows.Data

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' The caption of an execute button bound to the status of its action: Cancel while it runs,
    ''' Execute otherwise (FileEditorApiService: the same button starts, cancels and clears the run).
    ''' </summary>
    Public Class EnumStatusToButtonTextConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return If(TypeOf value Is ExecutionStatus AndAlso CType(value, ExecutionStatus) = ExecutionStatus.Executing, Literals.Cancel, Literals.Execute)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return Binding.DoNothing
        End Function

    End Class

End Namespace
