''' <summary>
''' Wraps a value as an execute-action statement. A GenericObjectValue is kept for code generation,
''' while any other object is stored directly. Value evaluates the GenericObjectValue on first use
''' and caches the result, and Code returns Nothing when no GenericObjectValue is held.
''' </summary>
Public Class GenericObjectStm
	Inherits SqlStm
	Implements IGenericObject

	Friend ReadOnly GenericObject As GenericObjectValue

	Friend Sub New(obj As Object, Optional config As Config = Nothing)
		MyBase.New(InstructionType.ExecuteAction)
		If TypeOf (obj) Is GenericObjectValue Then
			GenericObject = obj
		Else
			[Object] = obj
		End If
	End Sub

	Friend Property [Object] As Object

	Public Function Value() As Object Implements IGenericObject.Value
		If [Object] Is Nothing Then
			[Object] = GenericObject.Value()
		End If
		Return [Object]
	End Function

	Friend Overrides Function Code(config As Config) As SqlString
		Return GenericObject?.Code(config)
	End Function


End Class
