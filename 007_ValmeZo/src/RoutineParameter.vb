Imports Sydadex.Sql
Imports Sydadex.Sql.TSql
Imports Sydadex.Sql.CoreModule

''' <summary>
''' Argumento o parámetro de una rutina t-sql
''' </summary>
<SDL("ROUTINE PARAMETER", SerializationModes.Raw)>
Public Class RoutineParameter

    ''' <summary>
    ''' Nombre del parámetro
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' Tipo de dato
    ''' </summary>
    Public Property DataType As String

    ''' <summary>
    ''' Derived from Name and DataType, so it is left out of serialization.
    ''' </summary>
    <NoSerialize>
    Public ReadOnly Property Definition As String
        Get
            ' For example, Name "@id" and DataType "int" give "@id int".
            Return $"{Name} {DataType}"
        End Get
    End Property

    Sub New()

    End Sub

    ''' <summary>
    ''' The data type includes its length, as given by the parameter info.
    ''' </summary>
    Sub New(p As RoutineParameterInfo)
        Name = p.ParameterName
        DataType = p.DataTypeWithLenght
    End Sub

End Class
