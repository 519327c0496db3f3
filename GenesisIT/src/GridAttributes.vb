Namespace ComponentModel

    ''' <summary>
    ''' Hides a property's column on the grids named here, or on every grid when no name is given.
    ''' Grids are matched by their Name.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class HideOnGridAttribute
        Inherits Attribute

        Private ReadOnly _gridNames As String()

        Public Sub New(ByVal ParamArray gridNames As String())
            _gridNames = gridNames
        End Sub

        Public Function IsVisibleOn(ByVal grid As DataGridView) As Boolean
            Return _gridNames.Length > 0 AndAlso Array.IndexOf(_gridNames, grid.Name) < 0
        End Function

    End Class

    ''' <summary>
    ''' Position of a property's column among the columns that carry this attribute, lowest first.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class DisplayIndexAttribute
        Inherits Attribute

        Private ReadOnly _displayIndex As Integer

        Public Sub New(ByVal displayIndex As Integer)
            _displayIndex = displayIndex
        End Sub

        Public ReadOnly Property DisplayIndex() As Integer
            Get
                Return _displayIndex
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Whether a property's column starts visible.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class VisibleAttribute
        Inherits Attribute

        Private ReadOnly _visible As Boolean

        Public Sub New(ByVal visible As Boolean)
            _visible = visible
        End Sub

        Public ReadOnly Property Visible() As Boolean
            Get
                Return _visible
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Names the property of the current user's object that holds this column's permission.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class PermissionPropertyAttribute
        Inherits Attribute

        Private ReadOnly _permissionProperty As String

        Public Sub New(ByVal permissionProperty As String)
            _permissionProperty = permissionProperty
        End Sub

        Public ReadOnly Property PermissionProperty() As String
            Get
                Return _permissionProperty
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Names the kind of column to build for a property, such as "DataGridViewComboBoxColumn".
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class CellTypeNameAttribute
        Inherits Attribute

        Private ReadOnly _cellTypeName As String

        Public Sub New(ByVal cellTypeName As String)
            _cellTypeName = cellTypeName
        End Sub

        Public ReadOnly Property CellTypeName() As String
            Get
                Return _cellTypeName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Most characters a text cell takes.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class MaxLengthAttribute
        Inherits Attribute

        Private ReadOnly _maxLength As Integer

        Public Sub New(ByVal maxLength As Integer)
            _maxLength = maxLength
        End Sub

        Public ReadOnly Property MaxLength() As Integer
            Get
                Return _maxLength
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Alignment and format string for a property's cells, such as MiddleRight and "N2".
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class CellStyleAttribute
        Inherits Attribute

        Private ReadOnly _cellStyle As New DataGridViewCellStyle

        Public Sub New(ByVal alignment As DataGridViewContentAlignment, ByVal format As String)
            _cellStyle.Alignment = alignment
            _cellStyle.Format = format
        End Sub

        Public ReadOnly Property CellStyle() As DataGridViewCellStyle
            Get
                Return _cellStyle
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Back colour of a property's cells, given by colour name, such as "LightYellow".
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class BackColorAttribute
        Inherits Attribute

        Private ReadOnly _backColor As Color

        Public Sub New(ByVal colorName As String)
            _backColor = Color.FromName(colorName)
        End Sub

        Public ReadOnly Property BackColor() As Color
            Get
                Return _backColor
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Whether a property's column stays in place when the grid scrolls sideways.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public NotInheritable Class FrozenAttribute
        Inherits Attribute

        Private ReadOnly _frozen As Boolean

        Public Sub New(ByVal frozen As Boolean)
            _frozen = frozen
        End Sub

        Public ReadOnly Property Frozen() As Boolean
            Get
                Return _frozen
            End Get
        End Property

    End Class

End Namespace
