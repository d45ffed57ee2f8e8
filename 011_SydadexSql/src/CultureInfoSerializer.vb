' Serializes a CultureInfo as a one-line CULTURE value through its Name property. Reading Name
' gives invariant when no culture is held or the held one is the invariant culture, and the
' culture's own name otherwise. Setting it maps invariant, and any name for which GetCultureInfo
' throws CultureNotFoundException, to the invariant culture, so deserializing never leaves Item
' empty.
Imports System.Globalization

<SDL("CULTURE", SerializationModes.InOneLine)>
Class CultureInfoSerializer : Inherits Serializer(Of CultureInfo)

    Const InvariantName As String = "invariant"


    Property Name As String
        Get
            If Item Is Nothing Or Item Is CultureInfo.InvariantCulture Then
                Return InvariantName
            Else
                Return Item.Name
            End If
        End Get
        Set(value As String)
            If value.EsIgualA(InvariantName) Then
                Item = CultureInfo.InvariantCulture
            Else
                Try
                    Item = CultureInfo.GetCultureInfo(value)
                Catch ex As CultureNotFoundException
                    Item = CultureInfo.InvariantCulture
                End Try
            End If
        End Set
    End Property

    Public Sub New()
    End Sub
    Public Sub New(item As CultureInfo)
        MyBase.New(item)
    End Sub

    Public Sub New(name As String)
        Me.Name = name
    End Sub


    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
