Imports System.Runtime.CompilerServices
Imports ValmeZo

''' <summary>
''' A query column as a name with the icon of its business item's nature (for column choosers).
''' </summary>
Public Module ExtensionesDeQueryColumn

    <Extension>
    Public Function ToNameWithIcon(col As QueryColumn) As NameWithIcon
        Dim icon As System.Windows.Media.ImageSource = Nothing
        If col.IsBusinessItem() Then
            Dim nature = col.BusinessItem.ObjectNature
            Dim img = GetType(ObjectNature).GetField(nature.ToString())?.GetCustomAttributes(GetType(ImageAttribute), False).OfType(Of ImageAttribute).FirstOrDefault()?.Image16
            If img.HasValue Then icon = img.Value.ToImageSource()
        End If
        Return New NameWithIcon With {.Name = col.Alias, .Icon = icon}
    End Function

End Module
