' Holds an image as a raw byte array.
Imports Sydadex.Sql

<SDL("IMAGE BYTES", SerializationModes.IgnoreSecrets)>
Public Interface IImageBytes

    Property Data As Byte()

End Interface
