''' <summary>
''' None is 0, the default when no key generation applies. User, Identity and IdentityIdentifier
''' are the names the entity declarations of the upper layers use (joined here): User is given
''' by the user, the identity kinds by the database, like AutoIncrement.
''' </summary>
Public Enum PkType
	[None]
	AutoIncrement
	User
	Identity
	IdentityIdentifier
End Enum
