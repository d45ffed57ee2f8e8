''' <summary>
''' Keeps text only in encrypted form in Data; Text encrypts on set, decrypts on get, and is not
''' serialized.
''' </summary>
<SDL("ENCRYPTED TEXT", SerializationModes.InOneLine)>
Friend Class EncryptedText

	Public Sub New()
	End Sub

	<NoSerialize>
	Public Property Text As String
		Get
			Return Data.Decrypt(Nothing)
		End Get
		Set(value As String)
			Data = value.Encrypt(Nothing)
		End Set
	End Property

	Public Property Data As String
End Class
