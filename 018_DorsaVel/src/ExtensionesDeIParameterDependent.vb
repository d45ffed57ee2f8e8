' Skips parameter setup for an empty or null parameter list; otherwise passes object, list and
' catalog to PanelConfigurarParametros.ShowIfNeeded.
Imports ValmeZo
Imports Sydadex.Sql

Public Module ExtensionesDeIParameterDependent

    <System.Runtime.CompilerServices.Extension>
    Public Sub RequestParameters(pd As IParameterDependent, usedParameters As IEnumerable(Of Parameter), cat As ICommonCatalog)
        If usedParameters.IsNullOrEmpty() Then Return
        DorsaVel.Paneles.PanelConfigurarParametros.ShowIfNeeded(pd, usedParameters, cat)
    End Sub
End Module
