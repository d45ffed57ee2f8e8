' These are binding converters. One shows text in upper case using the binding's culture. The
' other turns a data-source type name into a new instance of its editor control, found by naming
' convention in the assembly that holds DataSourceBaseControl.
Imports System.Globalization
Imports System.Windows.Data

Namespace Converters

    ''' <summary>
    ''' The text in upper case.
    ''' </summary>
    Public Class StringToUpperConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return value?.ToString().ToUpper(culture)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' The value passes back unchanged, since the original casing cannot be recovered from
            ' the upper-case text.
            Return value
        End Function

    End Class

    ''' <summary>
    ''' The editor control of a data source, from the name of its type (DatasourcePostgreSql gives
    ''' a new PostgreSqlDatasourceControl); Nothing for a type with no editor.
    ''' </summary>
    Public Class TextoAControlSqlSourceConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Dim name = value?.ToString
            If String.IsNullOrEmpty(name) Then Return Nothing
            ' The prefix test ignores case, so both "datasourcePostgreSql" and
            ' "DatasourcePostgreSql" become "PostgreSql", which gives
            ' DorsaVel.Controls.PostgreSqlDatasourceControl.
            If name.StartsWith("Datasource", StringComparison.OrdinalIgnoreCase) Then name = name.Substring("Datasource".Length)
            ' The type lookup ignores case and returns Nothing instead of throwing when no such
            ' type exists.
            Dim t = GetType(Controls.DataSourceBaseControl).Assembly.GetType($"DorsaVel.Controls.{name}DatasourceControl", False, True)
            If t Is Nothing OrElse t.IsAbstract Then Return Nothing
            Return Activator.CreateInstance(t)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return Binding.DoNothing
        End Function

    End Class

End Namespace
