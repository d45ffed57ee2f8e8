Namespace Sydadex.Etl.View
''' <summary>
''' Sizes the panels' XAML shares (`{x:Static local:Def.MinButtonWidth}`).
''' </summary>
Public NotInheritable Class Def

    Public Shared ReadOnly Property MinButtonWidth As Double = 90
    Public Shared ReadOnly Property ButtonControlHeight As Double = 24

End Class
End Namespace
