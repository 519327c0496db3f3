Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Xml.Serialization

#Region "Portal Transfer Header"
''' <summary>
''' Holds the descriptive header for one transfer: its file path, job number, title, structure,
''' engineer, client and notes, plus created and last-modified times, all as plain get/set
''' properties backed by private fields. Strings start empty and both times start at
''' DateTime.MinValue, so an unfilled header returns empty text rather than Nothing until
''' something assigns it. CopyTo moves every property value onto another header by walking the
''' two objects' component-model property lists side by side.
''' </summary>
Public Class PortalTransferHeader
    Private _transferPath As String = ""
    Private _jobNumber As String = ""
    Private _title As String = ""
    Private _structure As String = ""
    Private _engineer As String = ""
    Private _client As String = ""
    Private _notes As String = ""
    ''' <summary>
    ''' DateTime.MinValue marks a time that has not been set, because a DateTime field cannot
    ''' hold Nothing.
    ''' </summary>
    Private _created As DateTime = DateTime.MinValue
    Private _lastModified As DateTime = DateTime.MinValue

    '_transferPath
#Region "TransferPath Property"

    '*****************************************
    '* TransferPath - 
    '*****************************************
    Public Property TransferPath() As String
        Get
            Return _transferPath
        End Get
        Set(Value As String)
            _transferPath = Value
        End Set
    End Property

#End Region

    '_jobnumber
#Region "JobNumber Property"

    '*****************************************
    '* JobNumber - 
    '*****************************************
    Public Property JobNumber() As String
        Get
            Return _jobNumber
        End Get
        Set(Value As String)
            ' The assignment happens only when the value differs. Under VB string comparison
            ' Nothing and an empty string count as equal, so assigning Nothing over an empty
            ' job number leaves the empty string in place.
            If (Value <> _jobNumber) Then
                _jobNumber = Value
            End If
        End Set
    End Property

#End Region

    '_title
#Region "Title Property"

    '*****************************************
    '* Title - 
    '*****************************************
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(Value As String)
            _title = Value
        End Set
    End Property

#End Region

    '_structure
#Region "Structure Property"

    '*****************************************
    '* Structure - 
    '*****************************************
    Public Property [Structure]() As String
        Get
            Return _structure
        End Get
        Set(Value As String)
            _structure = Value
        End Set
    End Property

#End Region

    '_engineer
#Region "Engineer Property"

    '*****************************************
    '* Engineer - 
    '*****************************************
    Public Property Engineer() As String
        Get
            Return _engineer
        End Get
        Set(Value As String)
            _engineer = Value
        End Set
    End Property

#End Region

    '_client
#Region "Client Property"

    '*****************************************
    '* Client - 
    '*****************************************
    Public Property Client() As String
        Get
            Return _client
        End Get
        Set(Value As String)
            _client = Value
        End Set
    End Property

#End Region

    '_notes
#Region "Notes Property"

    '*****************************************
    '* Notes - 
    '*****************************************
    Public Property Notes() As String
        Get
            Return _notes
        End Get
        Set(Value As String)
            _notes = Value
        End Set
    End Property

#End Region

    '_created
#Region "Created Property"

    '*****************************************
    '* Created - 
    '*****************************************
    Public Property Created() As DateTime
        Get
            Return _created
        End Get
        Set(Value As DateTime)
            _created = Value
        End Set
    End Property

#End Region

    '_lastModified
#Region "LastModified Property"

    '*****************************************
    '* LastModified - 
    '*****************************************
    Public Property LastModified() As DateTime
        Get
            Return _lastModified
        End Get
        Set(Value As DateTime)
            _lastModified = Value
        End Set
    End Property

#End Region

#Region "Constructor"

    '*****************************************
    ' New - 
    '*****************************************
    Public Sub New()
        ' This only chains to Object's constructor; all starting state comes from the field
        ' initialisers above.
        MyBase.New()
    End Sub

#End Region

#Region "CopyTo(destinationObject) Routine"

    '*****************************************
    '* CopyTo(destinationObject) - 
    '*****************************************
    Public Sub CopyTo(ByVal destinationObject As PortalTransferHeader)

        ' TypeDescriptor returns the public properties of each object, so the loop copies
        ' every property rather than a fixed list. Both collections must list those properties
        ' in the same order, because the index is what pairs them.
        Dim sourcePropertyDescriptorCollection As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(Me)
        Dim destinationPropertyDescriptorCollection As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(destinationObject)

        Dim propertyCount As Int32
        For propertyCount = 0 To sourcePropertyDescriptorCollection.Count - 1

            ' Each destination property is cleared before the copy. If the names at this index
            ' differ, the property stays cleared instead of keeping its old value. Clearing a
            ' DateTime this way gives its default, DateTime.MinValue.
            destinationPropertyDescriptorCollection.Item(propertyCount).SetValue(destinationObject, Nothing)

            If destinationPropertyDescriptorCollection.Item(propertyCount).Name = sourcePropertyDescriptorCollection.Item(propertyCount).Name Then
                ' The source value is copied only when the names match. For example, a source
                ' Title of "Hall 2" first becomes Nothing on the destination and then "Hall
                ' 2".
                destinationPropertyDescriptorCollection.Item(propertyCount).SetValue(destinationObject, sourcePropertyDescriptorCollection.Item(propertyCount).GetValue(Me))
            End If
        Next

    End Sub

#End Region

End Class
#End Region
