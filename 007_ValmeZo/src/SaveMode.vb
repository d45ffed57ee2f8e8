''' <summary>
''' Save target: Local (0) or Server (1).
''' </summary>
<System.Serializable> Public Enum SaveMode
    Local
    Server
End Enum
