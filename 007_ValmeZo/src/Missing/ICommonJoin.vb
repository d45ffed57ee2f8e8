Imports Sydadex.Sql

''' <summary>
''' A join of two catalog tables with its verification state (JoinBase).
''' </summary>
Public Interface ICommonJoin
    Inherits IJoin
    ReadOnly Property TieneError As Boolean
    ReadOnly Property EstaVerificado As Boolean
    Property VerificationResult As JoinVerification
    Property AvoidVerification As Boolean
    Function GetFKAnyDirection() As IForeignKey
    Sub Verify()
End Interface
