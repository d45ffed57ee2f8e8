Imports System.Globalization
Imports System.Windows.Data
Imports ValmeZo

Namespace Sydadex.Etl.View

    ''' <summary>
    ''' The root node of a data model's tables tree (DataModelDiagramControlTemplate): values are the
    ''' data model and the project.
    ''' </summary>
    Public Class DataModelNodeConverter
        Implements IMultiValueConverter

        Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
            Dim model = TryCast(values(0), IDataModel)
            Return If(model Is Nothing, Nothing, New NodeDataModelEtl(model, TryCast(values(1), Proyecto)))
        End Function

        Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
            Throw New NotSupportedException
        End Function

    End Class

End Namespace
