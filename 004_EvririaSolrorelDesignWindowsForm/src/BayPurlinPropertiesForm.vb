Imports System.Reflection

Public Class BayPurlinPropertiesForm

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Public WriteOnly Property SelectedBayPurlin() As Evriria.Solrorel.Design.Projects.BayPurlin
		Set(ByVal Value As Evriria.Solrorel.Design.Projects.BayPurlin)
			' The grid edits an adaptor wrapping the purlin rather than the purlin itself; the
			' title shows the bay number and run number.
			Me.BayPurlinPropertyGrid.SelectedObject = New Evriria.Solrorel.Design.Projects.BayPurlinUIAdaptor(Value)
			Me.Text = String.Format("Purlin Properties [Bay {0}, Purlin Run {1}]", Value.SpanABay.BayNumber, Value.PurlinRunNumber)
		End Set
	End Property

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            ' Escape closes the dialog.
            Case Keys.Escape
                Me.Close()
                Return True
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

	Public Overloads Sub Show(ByVal owner As Form, ByVal selectedBayPurlin As Evriria.Solrorel.Design.Projects.BayPurlin)
		' The purlin is assigned before the form is shown, so the grid and title are filled when
		' it appears.
		Me.SelectedBayPurlin = selectedBayPurlin
		Me.Owner = owner
		Me.Show()
	End Sub

#If DEBUG Then
    ''' <summary>
    ''' utility code to discover these property names to manipulate the property grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MoveSplitterToLongestDisplayName()
        ' Finds the longest DisplayName on the adaptor's properties, measures it in the grid's
        ' font, and moves the splitter to that width so no label is cut off.
        Dim selectedType As Type = Me.BayPurlinPropertyGrid.SelectedObject.GetType
        Dim displayName As String = ""

        Dim propertieInfo As System.Reflection.PropertyInfo
        For Each propertieInfo In selectedType.GetProperties()
            Dim customAttribute As System.Attribute
            For Each customAttribute In propertieInfo.GetCustomAttributes(GetType(System.ComponentModel.DisplayNameAttribute), False)
                If customAttribute.GetType Is GetType(System.ComponentModel.DisplayNameAttribute) Then
                    Dim nameAttribute As System.ComponentModel.DisplayNameAttribute = DirectCast(customAttribute, System.ComponentModel.DisplayNameAttribute)
                    If nameAttribute.DisplayName.Length > displayName.Length Then displayName = nameAttribute.DisplayName
                End If
            Next
        Next

        Dim iGraphics As Graphics = Graphics.FromHwnd(Me.Handle)
        Dim iFontSize As Size = iGraphics.MeasureString(displayName, Me.BayPurlinPropertyGrid.Font).ToSize

        Me.InternalLabelWidth = iFontSize.Width

    End Sub
#End If


    ''' <summary>
    ''' Uses reflection to reach the PropertyGrid's non-public "gridView" field; this relies on
    ''' Windows Forms internals, and a missing member yields Nothing and then a null reference.
    ''' Reading returns the label column width; setting calls MoveSplitterTo, and does nothing
    ''' where the grid has no such field (Mono's PropertyGrid).
    ''' </summary>
    Private Property InternalLabelWidth() As Integer
        Get
            Dim propertyGridType As System.Type = Me.BayPurlinPropertyGrid.GetType
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

            Dim propertyGridFieldInfo As System.Reflection.FieldInfo = propertyGridType.GetField("gridView", flags)
            Dim propertyGridView As Object = propertyGridFieldInfo.GetValue(Me.BayPurlinPropertyGrid)

            Dim gridViewType As System.Type = propertyGridView.GetType()
            Dim labelWidthProperty As System.Reflection.PropertyInfo = gridViewType.GetProperty("InternalLabelWidth", flags)
            Dim internalLabelWidthObject As Object = labelWidthProperty.GetValue(propertyGridView, BindingFlags.GetProperty, Nothing, Nothing, Nothing)

            Dim labelWidth As Integer = DirectCast(internalLabelWidthObject, Integer)
            Return labelWidth

        End Get
        Set(ByVal Value As Integer)
            Dim iPropertyGridType As System.Type = Me.BayPurlinPropertyGrid.GetType
            Dim iBindingFlags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

            Dim iPropertyGridMemberInfo As System.Reflection.FieldInfo = iPropertyGridType.GetField("gridView", iBindingFlags)
            If iPropertyGridMemberInfo Is Nothing Then Exit Property
            Dim iPropertyGridView As Object = iPropertyGridMemberInfo.GetValue(Me.BayPurlinPropertyGrid)

            Dim iGridViewType As System.Type = iPropertyGridView.GetType()
            Dim iMethodInfo As System.Reflection.MethodInfo = iGridViewType.GetMethod("MoveSplitterTo", iBindingFlags)
            iMethodInfo.Invoke(iPropertyGridView, New Object() {Value})
        End Set
    End Property

    ''' <summary>
    ''' Activated fires every time the form regains focus, so this flag makes the splitter move only
    ''' on the first activation, once the grid has a handle and its real size.
    ''' </summary>
    Dim blAlreadyExecuted As Boolean
    Private Sub BayPurlinPropertiesForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Me.blAlreadyExecuted Then Exit Sub
        Me.blAlreadyExecuted = True
        Form_Loaded()
    End Sub

    Private Sub Form_Loaded()
        ' The label column takes 70% of the grid width, so the designer width of 406 gives 284.
        Me.InternalLabelWidth = CInt((Me.BayPurlinPropertyGrid.Width * 0.7))
    End Sub

End Class
