Imports System.ComponentModel

''' <summary>
''' Base converter that makes a type expandable in property editors. It lists the type's properties
''' in the order a subclass puts into SortOrder.
''' </summary>
Public MustInherit Class BaseSorter
    Inherits ExpandableObjectConverter

    Protected SortOrder() As String

    Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As PropertyDescriptorCollection
        Dim collection As PropertyDescriptorCollection = TypeDescriptor.GetProperties(value, attributes)
        ' Properties named in SortOrder come first, in that order; the rest follow alphabetically.
        Return collection.Sort(SortOrder)
    End Function

End Class
