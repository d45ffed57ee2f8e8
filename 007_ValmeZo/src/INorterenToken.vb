#Region " Imports "

Imports Sydadex.Sql

#End Region

#Region " Interfaz de Norteren Token "

''' <summary>
''' NorterenToken must supply only this member. The attribute carries the literal name NORTEREN
''' TOKEN.
''' </summary>
<SDL("NORTEREN TOKEN", SerializationModes.Definition)>
Public Interface INorterenToken

#Region " Properties "

    Property Token As String

#End Region

End Interface

#End Region
