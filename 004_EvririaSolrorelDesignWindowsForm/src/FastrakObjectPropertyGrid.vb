Imports System.ComponentModel

Public Class FastrakObjectPropertyGrid

#Region " Properties "

	''' <summary>
	''' Forwards directly to the embedded PropertyGrid, so setting it changes the properties on
	''' display.
	''' </summary>
	Public Property SelectedObject() As Object
		Get
			Return Me.pgr.SelectedObject
		End Get
		Set(ByVal Value As Object)
			Me.pgr.SelectedObject = Value
		End Set
	End Property

#End Region

#Region " Constructor "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

#End Region

#Region " Methods "

	''' <summary>
	''' Embeds this form as a borderless child that fills parent. TopLevel must be False before
	''' a form can join another control's Controls. Any controls already in parent are removed
	''' first.
	''' </summary>
	Public Shadows Sub Show(ByVal parent As Control)
		Me.TopLevel = False
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.Dock = DockStyle.Fill
		With parent.Controls
			.Clear()
			.Add(Me)
		End With

		MyBase.Show()
	End Sub

	''' <summary>
	''' Selects the grid item keyed by label among the siblings of the currently selected item,
	''' then resets it to its default. This needs a selected item that has a parent.
	''' </summary>
	Public Sub ResetProperty(ByVal label As String)
		pgr.SelectedGridItem.Parent.GridItems.Item(label).Select()
		pgr.ResetSelectedProperty()
	End Sub

#End Region

End Class
