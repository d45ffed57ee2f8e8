''' <summary>
''' A view over a cloud service (AWS, GitHub): the Cloud kind that Language.GetCronoViewCategory
''' reads from the view's interfaces.
''' </summary>
Public Interface CloudCronoView
End Interface

''' <summary>The Cloud kind under its Sydadex$ name.</summary>
Public Interface CloudSydadexView
    Inherits CloudCronoView
End Interface
