' Lets designer code serialization recreate a VSOutlookButton by calling its parameterless
' constructor.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization

Class VSOutlookButtonConverter
    Inherits TypeConverter
    Public Overloads Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
        If destinationType Is GetType(InstanceDescriptor) Then Return True
        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    Public Overloads Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
        If destinationType Is GetType(InstanceDescriptor) Then
            ' With isComplete False, the serializer treats the constructor call as only part of
            ' rebuilding the button, so it also writes out its property values.
            Return New InstanceDescriptor((GetType(VSOutlookButton).GetConstructor(Type.EmptyTypes)), Nothing, False)
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
