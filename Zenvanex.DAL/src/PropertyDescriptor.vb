Imports System.Runtime.CompilerServices

''' <summary>
''' Extends System.ComponentModel.PropertyDescriptor with the DataAttribute that SqlOperation reads.
''' </summary>
Public Module [PropertyDescriptor]

    ''' <summary>
    ''' The property's DataAttribute, or DataAttribute.Default (IsEmpty) when it has none.
    ''' </summary>
    <Extension()> _
    Public Function DataAttribute(ByVal self As System.ComponentModel.PropertyDescriptor) As ComponentModel.DataAttribute
        Return TryCast(self.Attributes(GetType(ComponentModel.DataAttribute)), ComponentModel.DataAttribute)
    End Function

End Module
