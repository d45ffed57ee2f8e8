' Merges two font property sets into a new object, where every non-null property of the second
' overrides the first. Both inputs are cloned, so neither is modified.
Imports System.Reflection
Imports Sydadex.Sql

Public Module ExtensionesDeFontProperties
    <Runtime.CompilerServices.Extension>
    Public Function Combine(prop1 As IFontProperties, prop2 As IFontProperties) As IFontProperties
        If prop1 Is Nothing Then Return If(prop2 Is Nothing, Nothing, prop2.CronoClone)
        If prop2 Is Nothing Then Return prop1.CronoClone()

        Dim toret = prop1.CronoClone
        Dim toAdd = prop2.CronoClone

        ' Properties are enumerated by reflection on the interface, so prop1 with Size 10 plus
        ' prop2 with Size Nothing and Bold True gives Size 10 and Bold True.
        Dim props = GetType(IFontProperties).GetProperties()
        For Each prop As PropertyInfo In props
            Dim value = prop.GetValue(toAdd)
            If value IsNot Nothing Then prop.SetValue(toret, value)
        Next

        Return toret
    End Function
End Module
