''' <summary>
''' Normal is 0, the default, and InOneLine is 1. Sql and SingleInstanceMode are the modes the
''' upper layers' SDL types declare (DRAWING COLOR, SYDADEX SERVER ... LOCATION); the SDL writer
''' lays them out like Normal (only InOneLine changes the layout).
''' </summary>
Public Enum SerializationModes
	Normal
	[InOneLine]
	Sql
	SingleInstanceMode
End Enum
