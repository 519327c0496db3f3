<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedSearchForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.FromPanel = New System.Windows.Forms.Panel()
        Me.FromComboBox = New System.Windows.Forms.ComboBox()
        Me.FromDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.ToPanel = New System.Windows.Forms.Panel()
        Me.ToComboBox = New System.Windows.Forms.ComboBox()
        Me.ToDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.AvailableListBox = New System.Windows.Forms.ListBox()
        Me.ToLabel = New System.Windows.Forms.Label()
        Me.FromLabel = New System.Windows.Forms.Label()
        Me.SelectedListBox = New System.Windows.Forms.ListBox()
        Me.AvailableLabel = New System.Windows.Forms.Label()
        Me.SelectedLabel = New System.Windows.Forms.Label()
        Me.ButtonTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.AddAllButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.RemoveAllButton = New System.Windows.Forms.Button()
        Me.CancelDialogButton = New System.Windows.Forms.Button()
        Me.OkDialogButton = New System.Windows.Forms.Button()
        Me.RangeErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel.SuspendLayout()
        Me.TableLayoutPanel.SuspendLayout()
        Me.FromPanel.SuspendLayout()
        Me.ToPanel.SuspendLayout()
        Me.ButtonTableLayoutPanel.SuspendLayout()
        CType(Me.RangeErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel
        '
        Me.Panel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel.Controls.Add(Me.TableLayoutPanel)
        Me.Panel.Location = New System.Drawing.Point(7, 6)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(579, 240)
        Me.Panel.TabIndex = 0
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel.ColumnCount = 3
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel.Controls.Add(Me.FromPanel, 0, 1)
        Me.TableLayoutPanel.Controls.Add(Me.ToPanel, 2, 1)
        Me.TableLayoutPanel.Controls.Add(Me.AvailableListBox, 0, 3)
        Me.TableLayoutPanel.Controls.Add(Me.ToLabel, 2, 0)
        Me.TableLayoutPanel.Controls.Add(Me.FromLabel, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.SelectedListBox, 2, 3)
        Me.TableLayoutPanel.Controls.Add(Me.AvailableLabel, 0, 2)
        Me.TableLayoutPanel.Controls.Add(Me.SelectedLabel, 2, 2)
        Me.TableLayoutPanel.Controls.Add(Me.ButtonTableLayoutPanel, 1, 3)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 4
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(579, 240)
        Me.TableLayoutPanel.TabIndex = 8
        '
        'FromPanel
        '
        Me.FromPanel.Controls.Add(Me.FromComboBox)
        Me.FromPanel.Controls.Add(Me.FromDateTimePicker)
        Me.FromPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FromPanel.Location = New System.Drawing.Point(3, 23)
        Me.FromPanel.Name = "FromPanel"
        Me.FromPanel.Size = New System.Drawing.Size(203, 22)
        Me.FromPanel.TabIndex = 9
        '
        'FromComboBox
        '
        Me.FromComboBox.AllowDrop = True
        Me.FromComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FromComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FromComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FromComboBox.FormattingEnabled = True
        Me.FromComboBox.Location = New System.Drawing.Point(0, 0)
        Me.FromComboBox.Name = "FromComboBox"
        Me.FromComboBox.Size = New System.Drawing.Size(203, 22)
        Me.FromComboBox.TabIndex = 0
        '
        'FromDateTimePicker
        '
        Me.FromDateTimePicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FromDateTimePicker.Location = New System.Drawing.Point(0, 0)
        Me.FromDateTimePicker.Name = "FromDateTimePicker"
        Me.FromDateTimePicker.Size = New System.Drawing.Size(203, 22)
        Me.FromDateTimePicker.TabIndex = 1
        '
        'ToPanel
        '
        Me.ToPanel.Controls.Add(Me.ToComboBox)
        Me.ToPanel.Controls.Add(Me.ToDateTimePicker)
        Me.ToPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToPanel.Location = New System.Drawing.Point(372, 23)
        Me.ToPanel.Name = "ToPanel"
        Me.ToPanel.Size = New System.Drawing.Size(204, 22)
        Me.ToPanel.TabIndex = 9
        '
        'ToComboBox
        '
        Me.ToComboBox.AllowDrop = True
        Me.ToComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ToComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ToComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToComboBox.FormattingEnabled = True
        Me.ToComboBox.Location = New System.Drawing.Point(0, 0)
        Me.ToComboBox.Name = "ToComboBox"
        Me.ToComboBox.Size = New System.Drawing.Size(204, 22)
        Me.ToComboBox.TabIndex = 0
        '
        'ToDateTimePicker
        '
        Me.ToDateTimePicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToDateTimePicker.Location = New System.Drawing.Point(0, 0)
        Me.ToDateTimePicker.Name = "ToDateTimePicker"
        Me.ToDateTimePicker.Size = New System.Drawing.Size(204, 22)
        Me.ToDateTimePicker.TabIndex = 3
        '
        'AvailableListBox
        '
        Me.AvailableListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AvailableListBox.FormattingEnabled = True
        Me.AvailableListBox.IntegralHeight = False
        Me.AvailableListBox.ItemHeight = 14
        Me.AvailableListBox.Location = New System.Drawing.Point(3, 71)
        Me.AvailableListBox.Name = "AvailableListBox"
        Me.AvailableListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.AvailableListBox.Size = New System.Drawing.Size(203, 166)
        Me.AvailableListBox.TabIndex = 3
        '
        'ToLabel
        '
        Me.ToLabel.AutoSize = True
        Me.ToLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToLabel.Location = New System.Drawing.Point(372, 0)
        Me.ToLabel.Name = "ToLabel"
        Me.ToLabel.Size = New System.Drawing.Size(204, 20)
        Me.ToLabel.TabIndex = 1
        Me.ToLabel.Text = "Range &To :"
        Me.ToLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'FromLabel
        '
        Me.FromLabel.AutoSize = True
        Me.FromLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FromLabel.Location = New System.Drawing.Point(3, 0)
        Me.FromLabel.Name = "FromLabel"
        Me.FromLabel.Size = New System.Drawing.Size(203, 20)
        Me.FromLabel.TabIndex = 0
        Me.FromLabel.Text = "Range &From :"
        Me.FromLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SelectedListBox
        '
        Me.SelectedListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectedListBox.FormattingEnabled = True
        Me.SelectedListBox.IntegralHeight = False
        Me.SelectedListBox.ItemHeight = 14
        Me.SelectedListBox.Location = New System.Drawing.Point(372, 71)
        Me.SelectedListBox.Name = "SelectedListBox"
        Me.SelectedListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SelectedListBox.Size = New System.Drawing.Size(204, 166)
        Me.SelectedListBox.TabIndex = 6
        '
        'AvailableLabel
        '
        Me.AvailableLabel.AutoSize = True
        Me.AvailableLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AvailableLabel.Location = New System.Drawing.Point(3, 48)
        Me.AvailableLabel.Name = "AvailableLabel"
        Me.AvailableLabel.Size = New System.Drawing.Size(203, 20)
        Me.AvailableLabel.TabIndex = 2
        Me.AvailableLabel.Text = "A&vailable ({0}/{1}) :"
        Me.AvailableLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SelectedLabel
        '
        Me.SelectedLabel.AutoSize = True
        Me.SelectedLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SelectedLabel.Location = New System.Drawing.Point(372, 48)
        Me.SelectedLabel.Name = "SelectedLabel"
        Me.SelectedLabel.Size = New System.Drawing.Size(204, 20)
        Me.SelectedLabel.TabIndex = 5
        Me.SelectedLabel.Text = "&Selected ({0}/{1}) :"
        Me.SelectedLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ButtonTableLayoutPanel
        '
        Me.ButtonTableLayoutPanel.ColumnCount = 1
        Me.ButtonTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ButtonTableLayoutPanel.Controls.Add(Me.AddButton, 0, 1)
        Me.ButtonTableLayoutPanel.Controls.Add(Me.AddAllButton, 0, 2)
        Me.ButtonTableLayoutPanel.Controls.Add(Me.RemoveButton, 0, 4)
        Me.ButtonTableLayoutPanel.Controls.Add(Me.RemoveAllButton, 0, 5)
        Me.ButtonTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonTableLayoutPanel.Location = New System.Drawing.Point(212, 71)
        Me.ButtonTableLayoutPanel.Name = "ButtonTableLayoutPanel"
        Me.ButtonTableLayoutPanel.RowCount = 7
        Me.ButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.ButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.ButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.ButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.ButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.ButtonTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonTableLayoutPanel.Size = New System.Drawing.Size(154, 166)
        Me.ButtonTableLayoutPanel.TabIndex = 4
        '
        'AddButton
        '
        Me.AddButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddButton.Enabled = False
        Me.AddButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AddButton.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddButton.Location = New System.Drawing.Point(3, 11)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(148, 24)
        Me.AddButton.TabIndex = 0
        Me.AddButton.Text = "&Add ({0}) >"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'AddAllButton
        '
        Me.AddAllButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddAllButton.Enabled = False
        Me.AddAllButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AddAllButton.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddAllButton.Location = New System.Drawing.Point(3, 41)
        Me.AddAllButton.Name = "AddAllButton"
        Me.AddAllButton.Size = New System.Drawing.Size(148, 24)
        Me.AddAllButton.TabIndex = 1
        Me.AddAllButton.Text = "A&dd All ({0}) >>"
        Me.AddAllButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RemoveButton.Enabled = False
        Me.RemoveButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RemoveButton.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveButton.Location = New System.Drawing.Point(3, 101)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(148, 24)
        Me.RemoveButton.TabIndex = 2
        Me.RemoveButton.Text = "< &Remove ({0})"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RemoveAllButton.Enabled = False
        Me.RemoveAllButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RemoveAllButton.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RemoveAllButton.Location = New System.Drawing.Point(3, 131)
        Me.RemoveAllButton.Name = "RemoveAllButton"
        Me.RemoveAllButton.Size = New System.Drawing.Size(148, 24)
        Me.RemoveAllButton.TabIndex = 3
        Me.RemoveAllButton.Text = "<< R&emove All ({0})"
        Me.RemoveAllButton.UseVisualStyleBackColor = True
        '
        'CancelDialogButton
        '
        Me.CancelDialogButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelDialogButton.CausesValidation = False
        Me.CancelDialogButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelDialogButton.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.CancelDialogButton.Location = New System.Drawing.Point(508, 253)
        Me.CancelDialogButton.Name = "CancelDialogButton"
        Me.CancelDialogButton.Size = New System.Drawing.Size(78, 27)
        Me.CancelDialogButton.TabIndex = 1
        Me.CancelDialogButton.Text = "&Cancel"
        '
        'OkDialogButton
        '
        Me.OkDialogButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkDialogButton.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.OkDialogButton.Location = New System.Drawing.Point(421, 253)
        Me.OkDialogButton.Name = "OkDialogButton"
        Me.OkDialogButton.Size = New System.Drawing.Size(78, 27)
        Me.OkDialogButton.TabIndex = 0
        Me.OkDialogButton.Text = "&OK"
        '
        'RangeErrorProvider
        '
        Me.RangeErrorProvider.ContainerControl = Me
        '
        'AdvancedSearchForm
        '
        Me.AcceptButton = Me.OkDialogButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.CancelButton = Me.CancelDialogButton
        Me.ClientSize = New System.Drawing.Size(592, 286)
        Me.Controls.Add(Me.CancelDialogButton)
        Me.Controls.Add(Me.OkDialogButton)
        Me.Controls.Add(Me.Panel)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 320)
        Me.Name = "AdvancedSearchForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Advanced Filter"
        Me.Panel.ResumeLayout(False)
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.TableLayoutPanel.PerformLayout()
        Me.FromPanel.ResumeLayout(False)
        Me.ToPanel.ResumeLayout(False)
        Me.ButtonTableLayoutPanel.ResumeLayout(False)
        CType(Me.RangeErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents CancelDialogButton As System.Windows.Forms.Button
    Friend WithEvents OkDialogButton As System.Windows.Forms.Button
    Friend WithEvents FromComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents RangeErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToLabel As System.Windows.Forms.Label
    Friend WithEvents FromLabel As System.Windows.Forms.Label
    Friend WithEvents ToDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AvailableListBox As System.Windows.Forms.ListBox
    Friend WithEvents SelectedListBox As System.Windows.Forms.ListBox
    Friend WithEvents FromPanel As System.Windows.Forms.Panel
    Friend WithEvents FromDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents ToPanel As System.Windows.Forms.Panel
    Friend WithEvents ToComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AvailableLabel As System.Windows.Forms.Label
    Friend WithEvents SelectedLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents AddAllButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents RemoveAllButton As System.Windows.Forms.Button
End Class
