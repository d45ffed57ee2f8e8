''' <summary>
''' A yes/no value that may be unset: Undefined is 0, the value of an unset field
''' (TalviRia's PanelBindingConfiguration takes it as its fallback).
''' </summary>
Public Enum TriState As Integer
    Undefined = 0
    [False] = 1
    [True] = 2
End Enum
