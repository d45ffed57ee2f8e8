Imports System.Runtime.CompilerServices

Public Module ExtensionesDeFileInfo

    ''' <summary>
    ''' Opens the CSV file in the grid editor (<see cref="Paneles.PanelEditCsv"/>).
    ''' </summary>
    <Extension>
    Public Sub EditCSV(file As FileInfo)
        Paneles.PanelEditCsv.Show(file)
    End Sub

End Module
