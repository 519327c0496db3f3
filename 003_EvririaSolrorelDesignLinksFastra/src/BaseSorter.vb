Imports System.ComponentModel

#Region "BaseSorter"
''' <summary>
''' Serves as the base for the grid sorters. Used as a class's TypeConverter, it lists that
''' object's properties in the order a subclass puts in SortOrder, and leaves expansion
''' behaviour to ExpandableObjectConverter.
''' </summary>
Friend MustInherit Class BaseSorter
    Inherits ExpandableObjectConverter


    Protected SortOrder As String()


    Public Overrides Function GetPropertiesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function


    Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection

        Dim descriptors As PropertyDescriptorCollection
        Dim sortedDescriptors As PropertyDescriptorCollection

        descriptors = TypeDescriptor.GetProperties(value, attributes)
        ' SortOrder is filled by each subclass constructor, so it is in place before the grid
        ' asks for properties.
        sortedDescriptors = descriptors.Sort(SortOrder)
        Return sortedDescriptors

    End Function

End Class
#End Region
