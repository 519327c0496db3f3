Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace ComponentModel

    Public Module EnumExtensions

        ''' <summary>
        ''' The text of the member's DescriptionAttribute, or the member's name when it has none.
        ''' </summary>
        <Extension()> _
        Public Function GetDescription(ByVal value As [Enum]) As String
            Dim field As Reflection.FieldInfo = value.GetType().GetField(value.ToString())
            If field IsNot Nothing Then
                Dim attributes As Object() = field.GetCustomAttributes(GetType(DescriptionAttribute), False)
                If attributes.Length > 0 Then Return CType(attributes(0), DescriptionAttribute).Description
            End If
            Return value.ToString()
        End Function

    End Module

End Namespace
