Imports System.Runtime.CompilerServices
Imports System.Windows.Media

''' <summary>
''' The icon of a column's data type in the trees (018 RestApi NodesCatalogImportedTables): the
''' date or number image of the dimensions; other types have none.
''' </summary>
Public Module ExtensionesDeDataTypeIcon

    <Extension>
    Public Function Icon(dataType As Sydadex.Sql.DataType) As ImageSource
        Dim t = dataType?.NetType
        If t Is Nothing Then Return Nothing
        If t Is GetType(Date) OrElse t Is GetType(DateTimeOffset) Then Return Images16.DimensionDate.ToImageSource
        If ValmeZo.ExtensionesDeType.IsNumericType(t) Then Return Images16.DimensionNumber.ToImageSource
        Return Nothing
    End Function

End Module
