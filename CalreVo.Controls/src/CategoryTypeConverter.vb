' Lets the designer's code serializer write a category as a call to its parameterless constructor.
' CanConvertTo reports InstanceDescriptor as supported, and ConvertTo returns a descriptor with no
' arguments, marked incomplete by the False flag, so the remaining properties are written as
' separate assignments. Any other destination type goes to the base converter.
Option Strict On

Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization
Imports System.Reflection

''' <summary>
''' Provides a type converter to convert <see cref="VSOutlookCategory" /> objects to and from other data types.
''' </summary>
Friend Class CategoryTypeConverter : Inherits TypeConverter

    'Methods
    Public Overrides Function CanConvertTo(ByVal Context As ITypeDescriptorContext, ByVal DestinationType As Type) As Boolean
        If DestinationType Is GetType(InstanceDescriptor) Then Return True
        Return MyBase.CanConvertTo(Context, DestinationType)
    End Function

    Public Overrides Function ConvertTo(ByVal Context As ITypeDescriptorContext, ByVal Culture As CultureInfo, ByVal Value As Object, ByVal DestinationType As Type) As Object
        If DestinationType Is GetType(InstanceDescriptor) Then
            Return New InstanceDescriptor(GetType(VSOutlookCategory).GetConstructor(Type.EmptyTypes), Nothing, False)
        End If
        Return MyBase.ConvertTo(Context, Culture, Value, DestinationType)
    End Function

End Class
