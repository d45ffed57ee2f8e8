''' <summary>
''' This is assembly-level only. It records which SydadexProducts value the assembly belongs to.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class AssemblySydadexProductAttribute
    Inherits Attribute
    Public ReadOnly Product As SydadexProducts
    Sub New(product As SydadexProducts)
        Me.Product = product
    End Sub
End Class
