#Region "DisplayNameAttribute"

''' <summary>
''' Lets a property carry a human-readable label and makes the component-model layer report it.
''' DisplayNameAttribute stores the label text. DisplayNameObject answers type-description queries
''' for classes that inherit it and wraps each of their properties in a
''' DisplayNamePropertyDescriptor. That wrapper passes every operation through to the original
''' descriptor except DisplayName, which it takes from the attribute when one is present.
''' </summary>
<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
Public Class DisplayNameAttribute
    Inherits System.Attribute

#Region "Local data"

    Private _displayName As String = ""

#End Region

#Region "Constructor"

    Public Sub New(displayName As String)
        MyBase.New()
        _displayName = displayName
    End Sub

#End Region

#Region "DisplayName"

    Public ReadOnly Property DisplayName() As String
        Get
            Return _displayName
        End Get
    End Property

#End Region

End Class

#End Region

#Region "DisplayNameObject"

Public Class DisplayNameObject
    Implements System.ComponentModel.ICustomTypeDescriptor

    ''' <summary>
    ''' The wrapped set is built on the first unfiltered GetProperties call and reused after that, so
    ''' it stays fixed for the object's lifetime.
    ''' </summary>
    Private displayNameProperties As System.ComponentModel.PropertyDescriptorCollection


#Region "ICustomTypeDescriptor Microsoft methods"

    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes

        ' The True argument tells TypeDescriptor to ignore this object's own
        ' ICustomTypeDescriptor, which keeps these calls from coming back here and recursing.
        ' Every method in this region forwards the same way.
        Return System.ComponentModel.TypeDescriptor.GetAttributes(Me, True)

    End Function


    Public Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName

        Return System.ComponentModel.TypeDescriptor.GetClassName(Me, True)

    End Function

    Public Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName

        Return System.ComponentModel.TypeDescriptor.GetComponentName(Me, True)

    End Function

    Public Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter

        Return System.ComponentModel.TypeDescriptor.GetConverter(Me, True)

    End Function

    Public Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent

        Return System.ComponentModel.TypeDescriptor.GetDefaultEvent(Me, True)

    End Function

    Public Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty

        Return System.ComponentModel.TypeDescriptor.GetDefaultProperty(Me, True)

    End Function

    Public Function GetEditor(editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor

        Return System.ComponentModel.TypeDescriptor.GetEditor(Me, editorBaseType, True)

    End Function

    Public Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents

        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, True)

    End Function

    Public Function GetEvents(attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents

        Return System.ComponentModel.TypeDescriptor.GetEvents(Me, attributes, True)

    End Function

#End Region

#Region "ICustomTypeDescriptor Extended methods"

    Public Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties

        ' The first call fills the cache. For example, a class with properties A and B yields two
        ' wrapped descriptors, and every later call returns those same two.
        If displayNameProperties Is Nothing Then

            Dim properties As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(Me, True)

            displayNameProperties = New System.ComponentModel.PropertyDescriptorCollection(Nothing)

            For Each prop As System.ComponentModel.PropertyDescriptor In properties
                displayNameProperties.Add(New DisplayNamePropertyDescriptor(prop))
            Next

        End If

        Return displayNameProperties

    End Function

    ''' <summary>
    ''' This overload builds a fresh wrapped set on every call and leaves the cache above untouched,
    ''' so the attribute filter always takes effect.
    ''' </summary>
    Public Function GetProperties(attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties


        Dim properties As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(Me, attributes, True)

        Dim filteredProperties As New System.ComponentModel.PropertyDescriptorCollection(Nothing)

        For Each prop As System.ComponentModel.PropertyDescriptor In properties
            filteredProperties.Add(New DisplayNamePropertyDescriptor(prop))
        Next

        Return filteredProperties

    End Function

    Public Function GetPropertyOwner(pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        ' This object is returned as the target for every descriptor, matching wrappers that act
        ' on the object itself.
        Return Me
    End Function

#End Region

End Class

#End Region

#Region "DisplayNamePropertyDescriptor"

''' <summary>
''' Wraps one property descriptor. MyBase.New copies its name and attributes, and every member below
''' forwards to it, with DisplayName the one change.
''' </summary>
Public Class DisplayNamePropertyDescriptor
    Inherits System.ComponentModel.PropertyDescriptor

    Private basePropertyDescriptor As System.ComponentModel.PropertyDescriptor

    Public Sub New(basePropertyDescriptor As System.ComponentModel.PropertyDescriptor)
        MyBase.New(basePropertyDescriptor)

        Me.basePropertyDescriptor = basePropertyDescriptor
    End Sub

    Public Overrides Function CanResetValue(component As Object) As Boolean

        Return basePropertyDescriptor.CanResetValue(component)

    End Function

    Public Overrides ReadOnly Property ComponentType() As Type

        Get
            Return basePropertyDescriptor.ComponentType
        End Get

    End Property

    Public Overrides Function GetValue(component As Object) As Object

        Return basePropertyDescriptor.GetValue(component)

    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean

        Get
            Return basePropertyDescriptor.IsReadOnly
        End Get

    End Property

    Public Overrides ReadOnly Property PropertyType() As Type

        Get
            Return basePropertyDescriptor.PropertyType
        End Get

    End Property

    Public Overrides Sub ResetValue(component As Object)

        basePropertyDescriptor.ResetValue(component)

    End Sub

    ''' <summary>
    ''' Writes go straight to the wrapped descriptor, so read-only and value rules stay those of the
    ''' original property.
    ''' </summary>
    Public Overrides Sub SetValue(component As Object, value As Object)

        basePropertyDescriptor.SetValue(component, value)

    End Sub

    Public Overrides Function ShouldSerializeValue(component As Object) As Boolean

        Return basePropertyDescriptor.ShouldSerializeValue(component)

    End Function

    Public Overrides ReadOnly Property DisplayName() As String

        Get

            ' This starts from the wrapped descriptor's own display name, which stands when no
            ' DisplayNameAttribute is found.
            Dim displayNameString As String = basePropertyDescriptor.DisplayName

            For Each attr As Attribute In basePropertyDescriptor.Attributes
                ' The match is on the exact type, so an attribute derived from
                ' DisplayNameAttribute is not used. A property marked with DisplayName("Rafter
                ' Count") shows "Rafter Count", and an unmarked one keeps the base name.
                If attr.GetType.Equals(GetType(DisplayNameAttribute)) Then
                    displayNameString = DirectCast(attr, DisplayNameAttribute).DisplayName
                    Exit For
                End If
            Next

            Return displayNameString

        End Get

    End Property

End Class

#End Region
