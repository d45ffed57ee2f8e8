''' <summary>
''' Public identifier kinds starting at None, plus a friend list of five naming levels.
''' </summary>
Public Enum IdentifierType
None
Database
Table
Index
View
Procedure
[Function]
Schema
ParameterOption
Cte

Word
LoggerStrategy
LoadStrategy
ExtendedProperty
User
End Enum

Friend Enum IdentifierTypes
Column
Table
Schema
Database
Server
End Enum
