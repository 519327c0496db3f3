Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.Globalization

''' <summary>
''' Lets a designer or property grid edit a Type-valued property as text. Strings are converted to a
''' Type by name, and Type values are converted back to their ToString form.
''' </summary>
Public Class TypeTypeConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function
    Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        If destinationType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    ''' <summary>
    ''' In a designer, the ITypeResolutionService resolves the name through the design host. Without
    ''' one, Type.GetType searches only the calling assembly and mscorlib unless the name is
    ''' assembly-qualified, and it returns Nothing for an unknown name.
    ''' </summary>
    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim ts As ITypeResolutionService = Nothing
            If context IsNot Nothing Then
                ts = CType(context.GetService(GetType(ITypeResolutionService)), ITypeResolutionService)
            End If
            Dim t As Type = Nothing
            Dim s As String = CStr(value)

            If (ts IsNot Nothing) Then
                t = ts.GetType(s)
            Else
                t = Type.GetType(s)
            End If

            Return t
        End If

        Return MyBase.ConvertFrom(context, culture, value)
    End Function
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        ' Type.ToString gives the namespace-qualified name without the assembly, such as
        ' System.Int32, and ConvertFrom can read that name back.
        If destinationType Is GetType(String) Then
            If value Is Nothing Then
                Return String.Empty
            End If
            Return value.ToString()
        End If

        If destinationType Is GetType(InstanceDescriptor) Then
            Dim mi As MethodInfo = GetType(Type).GetMethod("GetType", New Type() {GetType(String)})
            Return New InstanceDescriptor(mi, New Object() {DirectCast(value, Type).AssemblyQualifiedName})
        End If
        ' Any destination type other than String or InstanceDescriptor gives Nothing.
        Return Nothing
    End Function
End Class
