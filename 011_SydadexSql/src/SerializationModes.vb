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
	' Modes ValmeZo's SDL types name: laid out like Normal, or in one line.
	IgnoreSecrets = Normal
	Json = Normal
	JsonMode = Normal
	Detailed = Normal
	NoDefaultProperties = Normal
	AllProperties = Normal
	Xml = Normal
	Raw = Normal
	Extended = Normal
	FullExtended = Normal
	Attributes = Normal
	Definition = Normal
	Properties = Normal
	Full = Normal
	NameOnly = Normal
	Catalog = Normal
	Elements = Normal
	OneLineValuesWithDelimiter = [InOneLine]
End Enum
