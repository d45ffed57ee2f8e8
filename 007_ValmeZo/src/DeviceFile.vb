' Holds a generated device identifier that Save serializes into a text file in a Sydadex folder
' under common application data, then signs.
Imports System.IO
Imports Sydadex.Sql

<SDL("DEVICE")>
Public Class DeviceFile
    Const Filename As String = "device.txt"

    <NoSerialize>
    Public Shared ReadOnly Property File As FileInfo
        Get
            Dim dir As DirectoryInfo = Directories.CommonApplicationData
            ' With no common application data directory, File is Nothing and Save does nothing.
            If dir Is Nothing Then Return Nothing
            Return dir.CombineExistingDirectory("Sydadex").Combine(Filename)
        End Get
    End Property

    Public Property Guid As String

    Public Sub New()
        Guid = Maths.CreateGuid(12)
    End Sub

    Public Sub Save()
        If File Is Nothing Then Return
        File.WriteText(Me.SydadexSerialize)
        File.Sign
    End Sub
End Class
