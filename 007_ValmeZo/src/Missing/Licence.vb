''' <summary>
''' The licence the running program was given. This library only carries it: nothing here reads,
''' checks or issues one.
''' </summary>
Public Class Licence
    Public Property LicenceKey As String
End Class

''' <summary>
''' Holds the licence of the running program, as the program that loads it sets it (Nothing when
''' none was loaded). Sessions and runtime information read it from here.
''' </summary>
Public NotInheritable Class TalteTix
    Public Shared Property Licence As Licence

    Private Sub New()
    End Sub
End Class
