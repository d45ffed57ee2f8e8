''' <summary>
''' Video address kinds; every member except Unknown (0) names an icon.
''' </summary>
<Serializable> Public Enum VideoUriType
    Unknown
    <Image(Images16.Video)> [File]
    <Image(Images16.Youtube)> Youtube
    <Image(Images16.Vimeo)> Vimeo
End Enum
