''' <summary>
''' Abstract CSV view base that gives each directory subclass the MiscCronoView marker.
''' </summary>
Public MustInherit Class ADCronoView : Inherits CsvCronoView : Implements MiscCronoView

End Class
