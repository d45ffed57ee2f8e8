''' <summary>
''' One line of the compact (line by line) form of an SDL object: an object line names a type
''' (with an optional default text), a property name line opens a property whose value follows,
''' an assignment line sets a property. LineNumber is where the line stands in the script, for
''' the messages of ProcessParserException.
''' </summary>
Friend MustInherit Class Line
    Inherits ScriptNode

    Public ReadOnly Property LineNumber As Integer
        Get
            Return If(Location Is Nothing, 0, Location.LineNumber)
        End Get
    End Property

End Class

Friend Class ObjectLine
    Inherits Line

    Friend ReadOnly ObjectTypeName As ObjectTypeName
    Friend ReadOnly GenericObject As GenericObjectValue
    ''' <summary>The text after the type name; Nothing when the line has none.</summary>
    Friend Property DefaultTextValue As StringValue

    Sub New(objectTypeName As ObjectTypeName)
        Me.ObjectTypeName = objectTypeName
    End Sub

    Sub New(genericObject As GenericObjectValue)
        Me.GenericObject = genericObject
        Me.ObjectTypeName = genericObject?.ObjectTypeName
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim head As String = If(GenericObject IsNot Nothing, GenericObject.Code(config).ToString, ObjectTypeName?.Code(config).ToString)
        If DefaultTextValue Is Nothing Then Return head
        Return $"{head} {DefaultTextValue.Code(config)}"
    End Function

End Class

Friend Class PropertyNameLine
    Inherits Line

    Friend ReadOnly Name As String

    Sub New(propertyName As PropertyName)
        Name = propertyName.Name
    End Sub

    Sub New(objectTypeName As ObjectTypeName)
        Name = objectTypeName.Name
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return $"{Name.EncorchetaSiToca}="
    End Function

End Class

Friend Class AssigmentLine
    Inherits Line

    Friend ReadOnly Assignment As Assignment

    Sub New(assignment As Assignment)
        Me.Assignment = assignment
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return Assignment.Code(config)
    End Function

End Class

Friend Class ObjectLineList
    Inherits ScriptNodeList(Of Line)

    Sub New(first As Line)
        MyBase.New(first)
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return String.Join(vbCrLf, Items.Select(Function(l) l.Code(config).ToString))
    End Function

End Class

''' <summary>
''' A value that stands alone on a line of the compact form (a string or another literal). The
''' grammar reaches no rule that builds one yet (see the parser notes), so nothing implements it.
''' </summary>
Friend Interface LineLiteral
End Interface
