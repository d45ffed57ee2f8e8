Imports MathNet.Numerics.Statistics

''' <summary>Contains a set of summary statistics functions.</summary>
Public Module StatisticFunctions

    ''' <summary>Calculates the geometric mean of a list of values.</summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    <CronoAggregate("Calculates geometric mean.", sqlName:="GMEAN")>
    Public Function GeometricMean(values As Object()) As Double
        Return ArrayStatistics.GeometricMean(values.Select(AddressOf ToDouble).ToArray())
    End Function

    ''' <summary>Calculates the geometric standard deviation of a list of values.</summary>
    ''' <param name="values"></param>
    ''' <returns></returns>
    <CronoAggregate("Calculates geometric standard deviation.", sqlName:="GSTDEV")>
    Public Function GeometricStandardDeviation(values As Object()) As Double
        ' Exp of the population standard deviation of natural logs; values 1 and e^2 give logs 0
        ' and 2, SD 1, result e ≈ 2.718. A zero gives -Infinity and a negative value gives NaN
        ' from Math.Log.
        Return Math.Exp(ArrayStatistics.PopulationStandardDeviation(values.Select(Function(v) Math.Log(ToDouble(v))).ToArray()))
    End Function

End Module
