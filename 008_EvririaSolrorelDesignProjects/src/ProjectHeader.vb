''' <summary>
''' Carries only the descriptive fields of a Project (path, job number, titles, client, notes and
''' dates), without building or load data. CopyToProject pushes these fields onto a full Project.
''' </summary>
Public Class ProjectHeader
    Implements System.IComparable

    Private _projectPath As String = ""
    Public Property ProjectPath() As String
        Get
            Return _projectPath
        End Get
        Set(ByVal value As String)
            _projectPath = value
        End Set
    End Property

    Private _jobNumber As String = ""
    Public Property JobNumber() As String
        Get
            Return _jobNumber
        End Get
        Set(ByVal value As String)
            ' There is no dirty flag here, so the comparison only skips assigning an identical
            ' value.
            If value <> _jobNumber Then
                _jobNumber = value
            End If
        End Set
    End Property

    Private _title As String = ""
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Private _structure As String = ""
    Public Property [Structure]() As String
        Get
            Return _structure
        End Get
        Set(ByVal value As String)
            _structure = value
        End Set
    End Property

    Private _engineer As String = ""
    Public Property Engineer() As String
        Get
            Return _engineer
        End Get
        Set(ByVal value As String)
            _engineer = value
        End Set
    End Property

    Private _client As String = ""
    Public Property Client() As String
        Get
            Return _client
        End Get
        Set(ByVal value As String)
            _client = value
        End Set
    End Property

    Private _notes As String = ""
    Public Property Notes() As String
        Get
            Return _notes
        End Get
        Set(ByVal value As String)
            _notes = value
        End Set
    End Property

    Private _created As Date = Nothing
    Public Property Created() As Date
        Get
            Return _created
        End Get
        Set(ByVal value As Date)
            _created = value
        End Set
    End Property

    Private _lastModified As Date = Nothing
    Public Property LastModified() As Date
        Get
            Return _lastModified
        End Get
        Set(ByVal value As Date)
            _lastModified = value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies by reflection, pairing properties by their index in the TypeDescriptor collections. A
    ''' value is copied only when the property names at the same index match, which holds between
    ''' two ProjectHeader instances.
    ''' </summary>
    Public Sub CopyToProjectHeader(ByVal destination As ProjectHeader)
        Dim originalProperties As System.ComponentModel.PropertyDescriptorCollection
        Dim destinationProperties As System.ComponentModel.PropertyDescriptorCollection

        originalProperties = System.ComponentModel.TypeDescriptor.GetProperties(Me)
        destinationProperties = System.ComponentModel.TypeDescriptor.GetProperties(destination)

        For x As Integer = 0 To originalProperties.Count - 1
            destinationProperties(x).SetValue(destination, Nothing)
            If destinationProperties(x).Name = originalProperties(x).Name Then
                destinationProperties(x).SetValue(destination, originalProperties(x).GetValue(Me))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Goes through Project's setters. JobNumber therefore marks the destination Dirty when the
    ''' number differs, while the other fields overwrite without setting it. Building, site and load
    ''' data on the destination are left untouched.
    ''' </summary>
    Public Sub CopyToProject(ByVal destination As Project)
        With destination
            .ProjectPath = _projectPath
            .JobNumber = _jobNumber
            .Title = _title
            .Structure = _structure
            .Engineer = _engineer
            .Client = _client
            .Notes = _notes
            .Created = _created
            .LastModified = _lastModified
        End With
    End Sub

    ''' <summary>
    ''' An equality test rather than an ordering: it returns 0 only when every String property
    ''' matches and -1 on the first difference. Created and LastModified are Dates and so are not
    ''' compared, and obj must be a ProjectHeader or DirectCast throws.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim selfProperties As System.ComponentModel.PropertyDescriptorCollection
        Dim objProperties As System.ComponentModel.PropertyDescriptorCollection

        selfProperties = System.ComponentModel.TypeDescriptor.GetProperties(Me)
        objProperties = System.ComponentModel.TypeDescriptor.GetProperties(DirectCast(obj, ProjectHeader))

        For x As Integer = 0 To selfProperties.Count - 1
            If selfProperties(x).Name = objProperties(x).Name Then
                Select Case selfProperties(x).PropertyType.Name.ToUpper
                    Case "STRING"
                        If CType(selfProperties(x).GetValue(Me), String) <> CType(objProperties(x).GetValue(obj), String) Then Return -1
                End Select
            Else
                Return -1
            End If
        Next
        Return 0
    End Function
End Class
