' Reads a date stored as two 32-bit integers.
Imports Sydadex.Sql

Public Module ExtensionesDeBinaryReader
    <System.Runtime.CompilerServices.Extension>
    Public Function ReadDatetime(reader As System.IO.BinaryReader) As Date
        Dim days As Integer = reader.ReadInt32()
        Dim milliseconds As Integer = reader.ReadInt32()
        ' Days, then milliseconds, are added to 1900-01-01, so days 1 and milliseconds 3600000
        ' give 1900-01-02 01:00.
        Return "1900-01-01".ToDate().AddDays(days).AddMilliseconds(milliseconds)
    End Function
End Module
