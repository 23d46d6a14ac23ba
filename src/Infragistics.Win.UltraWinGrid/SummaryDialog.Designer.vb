Partial Friend Class SummaryDialog
	Inherits System.Windows.Forms.Form

	Private averageCheckBox As System.Windows.Forms.CheckBox
	Private countCheckBox As System.Windows.Forms.CheckBox
	Private maximumCheckBox As System.Windows.Forms.CheckBox
	Private minimumCheckBox As System.Windows.Forms.CheckBox
	Private sumCheckBox As System.Windows.Forms.CheckBox
	Private okButton As System.Windows.Forms.Button
	Private buttonCancel As System.Windows.Forms.Button
	Private panelCheckboxes As System.Windows.Forms.Panel
	Private panelRadios As System.Windows.Forms.Panel
	Private averageRadio As System.Windows.Forms.RadioButton
	Private countRadio As System.Windows.Forms.RadioButton
	Private maximumRadio As System.Windows.Forms.RadioButton
	Private minimumRadio As System.Windows.Forms.RadioButton
	Private sumRadio As System.Windows.Forms.RadioButton
	Private noneRadio As System.Windows.Forms.RadioButton

	Private components As System.ComponentModel.Container = Nothing

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	Protected Overrides Sub Dispose( ByVal disposing As Boolean )
		If disposing Then
			If Not ( Me.components Is Nothing ) Then
				components.Dispose()
			End If
		End If

		MyBase.Dispose( disposing )
	End Sub

#Region "Component Designer generated code"
	''' <summary>
	''' Required method for Designer support - do not modify 
	''' the contents of this method with the code editor.
	''' </summary>
	Private Sub InitializeComponent()
		Me.averageCheckBox = New System.Windows.Forms.CheckBox
		Me.countCheckBox = New System.Windows.Forms.CheckBox
		Me.maximumCheckBox = New System.Windows.Forms.CheckBox
		Me.minimumCheckBox = New System.Windows.Forms.CheckBox
		Me.sumCheckBox = New System.Windows.Forms.CheckBox
		Me.okButton = New System.Windows.Forms.Button
		Me.buttonCancel = New System.Windows.Forms.Button
		Me.panelCheckboxes = New System.Windows.Forms.Panel
		Me.panelRadios = New System.Windows.Forms.Panel
		Me.sumRadio = New System.Windows.Forms.RadioButton
		Me.minimumRadio = New System.Windows.Forms.RadioButton
		Me.maximumRadio = New System.Windows.Forms.RadioButton
		Me.countRadio = New System.Windows.Forms.RadioButton
		Me.averageRadio = New System.Windows.Forms.RadioButton
		Me.noneRadio = New System.Windows.Forms.RadioButton
		Me.panelCheckboxes.SuspendLayout()
		Me.panelRadios.SuspendLayout()
		Me.SuspendLayout()
		' 
		' averageCheckBox
		' 
		Me.averageCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.averageCheckBox.Location = New System.Drawing.Point(16, 8)
		Me.averageCheckBox.Name = "averageCheckBox"
		Me.averageCheckBox.Size = New System.Drawing.Size(200, 24)
		Me.averageCheckBox.TabIndex = 0
		Me.averageCheckBox.Text = "Average"
		AddHandler Me.averageCheckBox.CheckStateChanged, AddressOf Me.checkBoxCheckStateChanged
		' 
		' countCheckBox
		' 
		Me.countCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.countCheckBox.Location = New System.Drawing.Point(16, 34)
		Me.countCheckBox.Name = "countCheckBox"
		Me.countCheckBox.Size = New System.Drawing.Size(200, 24)
		Me.countCheckBox.TabIndex = 1
		Me.countCheckBox.Text = "Count"
		AddHandler Me.countCheckBox.CheckStateChanged, AddressOf Me.checkBoxCheckStateChanged
		' 
		' maximumCheckBox
		' 
		Me.maximumCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.maximumCheckBox.Location = New System.Drawing.Point(16, 60)
		Me.maximumCheckBox.Name = "maximumCheckBox"
		Me.maximumCheckBox.Size = New System.Drawing.Size(200, 24)
		Me.maximumCheckBox.TabIndex = 2
		Me.maximumCheckBox.Text = "Maximum"
		AddHandler Me.maximumCheckBox.CheckStateChanged, AddressOf Me.checkBoxCheckStateChanged
		' 
		' minimumCheckBox
		' 
		Me.minimumCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.minimumCheckBox.Location = New System.Drawing.Point(16, 86)
		Me.minimumCheckBox.Name = "minimumCheckBox"
		Me.minimumCheckBox.Size = New System.Drawing.Size(200, 24)
		Me.minimumCheckBox.TabIndex = 3
		Me.minimumCheckBox.Text = "Minimum"
		AddHandler Me.minimumCheckBox.CheckStateChanged, AddressOf Me.checkBoxCheckStateChanged
		' 
		' sumCheckBox
		' 
		Me.sumCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.sumCheckBox.Location = New System.Drawing.Point(16, 112)
		Me.sumCheckBox.Name = "sumCheckBox"
		Me.sumCheckBox.Size = New System.Drawing.Size(200, 24)
		Me.sumCheckBox.TabIndex = 4
		Me.sumCheckBox.Text = "Sum"
		AddHandler Me.sumCheckBox.CheckStateChanged, AddressOf Me.checkBoxCheckStateChanged
		' 
		' okButton
		' 
		Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.okButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.okButton.Location = New System.Drawing.Point(16, 144)
		Me.okButton.Name = "okButton"
		Me.okButton.Size = New System.Drawing.Size(80, 32)
		Me.okButton.TabIndex = 5
		Me.okButton.Text = "O&k"
		' 
		' buttonCancel
		' 
		Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.buttonCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.buttonCancel.Location = New System.Drawing.Point(112, 144)
		Me.buttonCancel.Name = "cancelButton"
		Me.buttonCancel.Size = New System.Drawing.Size(96, 32)
		Me.buttonCancel.TabIndex = 6
		Me.buttonCancel.Text = "&Cancel"
		' 
		' panelCheckboxes
		' 
		Me.panelCheckboxes.Controls.AddRange(New System.Windows.Forms.Control() {Me.sumCheckBox, Me.averageCheckBox, Me.maximumCheckBox, Me.minimumCheckBox, Me.countCheckBox})
		Me.panelCheckboxes.Name = "panelCheckboxes"
		Me.panelCheckboxes.Size = New System.Drawing.Size(224, 144)
		Me.panelCheckboxes.TabIndex = 7
		' 
		' panelRadios
		' 
		Me.panelRadios.Controls.AddRange(New System.Windows.Forms.Control() {Me.noneRadio, Me.sumRadio, Me.minimumRadio, Me.maximumRadio, Me.countRadio, Me.averageRadio})
		Me.panelRadios.Name = "panelRadios"
		Me.panelRadios.Size = New System.Drawing.Size(224, 144)
		Me.panelRadios.TabIndex = 8
		' 
		' sumRadio
		' 
		Me.sumRadio.Location = New System.Drawing.Point(16, 114)
		Me.sumRadio.Name = "sumRadio"
		Me.sumRadio.Size = New System.Drawing.Size(200, 24)
		Me.sumRadio.TabIndex = 4
		Me.sumRadio.Text = "Sum"
		' 
		' minimumRadio
		' 
		Me.minimumRadio.Location = New System.Drawing.Point(16, 92)
		Me.minimumRadio.Name = "minimumRadio"
		Me.minimumRadio.Size = New System.Drawing.Size(200, 24)
		Me.minimumRadio.TabIndex = 3
		Me.minimumRadio.Text = "Minimum"
		' 
		' maximumRadio
		' 
		Me.maximumRadio.Location = New System.Drawing.Point(16, 70)
		Me.maximumRadio.Name = "maximumRadio"
		Me.maximumRadio.Size = New System.Drawing.Size(200, 24)
		Me.maximumRadio.TabIndex = 2
		Me.maximumRadio.Text = "Maximum"
		' 
		' countRadio
		' 
		Me.countRadio.Location = New System.Drawing.Point(16, 48)
		Me.countRadio.Name = "countRadio"
		Me.countRadio.Size = New System.Drawing.Size(200, 24)
		Me.countRadio.TabIndex = 1
		Me.countRadio.Text = "Count"
		' 
		' averageRadio
		' 
		Me.averageRadio.Location = New System.Drawing.Point(16, 26)
		Me.averageRadio.Name = "averageRadio"
		Me.averageRadio.Size = New System.Drawing.Size(200, 24)
		Me.averageRadio.TabIndex = 0
		Me.averageRadio.Text = "Average"
		' 
		' noneRadio
		' 
		Me.noneRadio.Location = New System.Drawing.Point(16, 5)
		Me.noneRadio.Name = "noneRadio"
		Me.noneRadio.Size = New System.Drawing.Size(200, 24)
		Me.noneRadio.TabIndex = 5
		Me.noneRadio.Text = "None"
		' 
		' SummaryDialog
		' 
		Me.AcceptButton = Me.okButton
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.buttonCancel
		Me.ClientSize = New System.Drawing.Size(226, 182)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.panelCheckboxes, Me.panelRadios, Me.buttonCancel, Me.okButton})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SummaryDialog"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Select Summaries"
		AddHandler Me.VisibleChanged, AddressOf Me.SummaryDialog_VisibleChanged
		Me.panelCheckboxes.ResumeLayout(False)
		Me.panelRadios.ResumeLayout(False)
		Me.ResumeLayout(False)
	End Sub
#End Region

End Class
