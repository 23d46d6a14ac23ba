' A modal dialog lets the user add or remove Average, Sum, Minimum, Maximum and Count summaries on
' one grid column. Show stores the column and opens the dialog modally. When the form becomes
' visible, VisibleChanged picks check boxes or radio buttons based on SingleSummariesOnly, marks
' the summaries that already exist, and enables only the kinds that suit the column's data type.
' After OK, Show runs SyncSummaryWithCheckBox for each kind so the band's summary collection
' matches the controls.
Imports System.ComponentModel
Imports Infragistics.Win

''' <summary>
''' Dialog for selecting the summaries of a column.
''' </summary>
Partial Friend Class SummaryDialog

	''' <summary>
	''' Show sets this field before the form is displayed. VisibleChanged and
	''' SyncSummaryWithCheckBox both read it through Column.
	''' </summary>
	Private columnValue As UltraGridColumn = Nothing

	Friend Sub New()
		'
		' Required for Windows Form Designer support
		'
		Me.InitializeComponent()
		Me.InitializeDialogStrings()
	End Sub


	''' <summary>
	''' The check boxes and radio buttons share resource keys, so both panels show the same labels.
	''' Only the radio panel has a None choice.
	''' </summary>
	Private Sub InitializeDialogStrings()
		' Set all the text after initializecomponent
		'
		Me.averageCheckBox.Text = Infragistics.Shared.SR.GetString("SummaryDialogAverage")
		Me.countCheckBox.Text = Infragistics.Shared.SR.GetString("SummaryDialogCount")
		Me.maximumCheckBox.Text = Infragistics.Shared.SR.GetString("SummaryDialogMaximum")
		Me.minimumCheckBox.Text = Infragistics.Shared.SR.GetString("SummaryDialogMinimum")
		Me.okButton.Text = Infragistics.Shared.SR.GetString("SummaryDialog_Button_OK")
		Me.sumCheckBox.Text = Infragistics.Shared.SR.GetString("SummaryDialogSum")
		Me.buttonCancel.Text = Infragistics.Shared.SR.GetString("SummaryDialog_Button_Cancel")
		Me.Text = Infragistics.Shared.SR.GetString("LDR_SelectSummaries")
		Me.averageRadio.Text = Infragistics.Shared.SR.GetString("SummaryDialogAverage")
		Me.countRadio.Text = Infragistics.Shared.SR.GetString("SummaryDialogCount")
		Me.maximumRadio.Text = Infragistics.Shared.SR.GetString("SummaryDialogMaximum")
		Me.minimumRadio.Text = Infragistics.Shared.SR.GetString("SummaryDialogMinimum")
		Me.sumRadio.Text = Infragistics.Shared.SR.GetString("SummaryDialogSum")
		Me.noneRadio.Text = Infragistics.Shared.SR.GetString("SummaryDialogNone")

	End Sub

	Private Sub checkBoxCheckStateChanged(ByVal sender As Object, ByVal e As EventArgs)
	End Sub


	Private ReadOnly Property [Column] As UltraGridColumn
		Get
			Return Me.columnValue
		End Get
	End Property


	''' <summary>
	''' The method adds the summary when the control is checked and none exists, or removes it when
	''' the control is unchecked and one exists. It returns True only when the collection changed.
	''' For example, if the control is checked and a Sum summary already exists, nothing happens and
	''' the result is False. A new summary uses this column both as its source and as its display
	''' position.
	''' </summary>
	Private Function SyncSummaryWithCheckBox( ByVal checkBoxChecked As Boolean, ByVal summaryType As SummaryType ) As Boolean
		Dim summaries As SummarySettingsCollection = Me.Column.Band.Summaries

		Dim summary As SummarySettings = summaries.FindSummary( Me.Column, summaryType, True )

		If checkBoxChecked Then
			If summary Is Nothing Then
				summaries.Add(summaryType, CType(Nothing, ICustomSummaryCalculator), Me.Column, SummaryPosition.UseSummaryPositionColumn, Me.Column)
				Return True
			End If
		Else
			If summary IsNot Nothing Then
				summaries.Remove(summary)
				Return True
			End If
		End If

		Return False
	End Function


	''' <summary>
	''' The method returns True only if OK was pressed and at least one summary was added or
	''' removed. Cancel, or OK with no change, returns False.
	''' </summary>
	Friend Overloads Function Show( ByVal column As UltraGridColumn ) As Boolean

		If column Is Nothing OrElse column.Band Is Nothing OrElse column.DataType Is Nothing Then
			Throw New ArgumentNullException( Infragistics.Shared.SR.GetString("LE_ArgumentNullException_149"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_103"))
		End If


		' This must be set before ShowDialog, because the VisibleChanged handler raised while
		' showing reads Column.
		Me.columnValue = column

		' try to find the appropriate window to own
		' the form.
		Dim windowOwner As IWin32Window = Nothing

		' If the owner form cannot be reached, the exception is swallowed and the dialog is shown
		' with a Nothing owner.
		Try
			windowOwner = Me.Column.Layout.Grid.FindForm()
		Catch
		End Try

		Dim result As DialogResult = Me.ShowDialog(windowOwner)

		Dim didSomething As Boolean = False

		' see if the ok button was pressed.
		If DialogResult.OK = result Then

			' Toggle any summaries
			'
			If Me.Column.SingleSummariesOnly Then

				' The sync call is on the left of OrElse so it always runs. With didSomething on
				' the left, every sync after the first change would be skipped. In radio mode at
				' most one radio is checked, so the other kinds are removed. Choosing None removes
				' all five.
				didSomething = Me.SyncSummaryWithCheckBox( Me.averageRadio.Checked, SummaryType.Average ) OrElse didSomething
				didSomething = Me.SyncSummaryWithCheckBox( Me.sumRadio.Checked, SummaryType.Sum ) OrElse didSomething
				didSomething = Me.SyncSummaryWithCheckBox( Me.minimumRadio.Checked, SummaryType.Minimum ) OrElse didSomething
				didSomething = Me.SyncSummaryWithCheckBox( Me.maximumRadio.Checked, SummaryType.Maximum ) OrElse didSomething
				didSomething = Me.SyncSummaryWithCheckBox( Me.countRadio.Checked, SummaryType.Count ) OrElse didSomething

			Else
				didSomething = Me.SyncSummaryWithCheckBox( Me.averageCheckBox.Checked, SummaryType.Average ) OrElse didSomething
				didSomething = Me.SyncSummaryWithCheckBox( Me.sumCheckBox.Checked, SummaryType.Sum ) OrElse didSomething
				didSomething = Me.SyncSummaryWithCheckBox( Me.minimumCheckBox.Checked, SummaryType.Minimum ) OrElse didSomething
				didSomething = Me.SyncSummaryWithCheckBox( Me.maximumCheckBox.Checked, SummaryType.Maximum ) OrElse didSomething
				didSomething = Me.SyncSummaryWithCheckBox( Me.countCheckBox.Checked, SummaryType.Count ) OrElse didSomething

			End If
		End If

		Return didSomething
	End Function


	Private Sub SummaryDialog_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
		' If the dialog is about to be shown
		If Me.Visible Then

			' The column's SingleSummariesOnly setting decides which panel is shown. Only that
			' panel's controls are filled in and read back by Show.
			Dim singleSummaryOnlyMode As Boolean = Me.Column.SingleSummariesOnly

			' set the visibility of the two panels
			Me.panelCheckboxes.Visible = Not singleSummaryOnlyMode
			Me.panelRadios.Visible = singleSummaryOnlyMode

			' get the column associated with the dialog
			Dim gridColumn As UltraGridColumn = Me.Column
			Dim columnDataType As Type = If(gridColumn IsNot Nothing, gridColumn.DataType, Nothing)

			' make sure our column is non-null
			If gridColumn IsNot Nothing AndAlso columnDataType IsNot Nothing Then

				' disable all checkboxes by default
				Me.averageCheckBox.Enabled = False
				Me.countCheckBox.Enabled = False
				Me.minimumCheckBox.Enabled = False
				Me.maximumCheckBox.Enabled = False
				Me.sumCheckBox.Enabled = False
				Me.averageRadio.Enabled = False
				Me.countRadio.Enabled = False
				Me.minimumRadio.Enabled = False
				Me.maximumRadio.Enabled = False
				Me.sumRadio.Enabled = False

				' If the column already has a summary, then check the appropriate box.
				'
				Dim summaries As SummarySettingsCollection = Me.Column.Band.Summaries
				' Existing summaries are marked checked before the controls are enabled. A control
				' that is later left disabled still reports Checked, so Show keeps that summary on
				' OK.
				If summaries IsNot Nothing Then
					If singleSummaryOnlyMode Then
						Me.averageRadio.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Average, True ))
						Me.countRadio.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Count, True ))
						Me.minimumRadio.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Minimum, True ))
						Me.maximumRadio.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Maximum, True ))
						Me.sumRadio.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Sum, True ))
					Else
						Me.averageCheckBox.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Average, True ) )
						Me.countCheckBox.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Count, True ) )
						Me.minimumCheckBox.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Minimum, True ) )
						Me.maximumCheckBox.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Maximum, True ) )
						Me.sumCheckBox.Checked = ( Nothing IsNot summaries.FindSummary( Me.Column, SummaryType.Sum, True ) )
					End If
				End If

				' The type tests run in order and the first match wins. Numeric columns allow all
				' five kinds. DateTime columns, and other types implementing IComparable, allow
				' Count, Minimum and Maximum. Any other type allows Count only. For example, a
				' String column matches the IComparable branch, so Average and Sum stay disabled.
				If gridColumn.IsColumnNumeric Then
					If singleSummaryOnlyMode Then
						Me.averageRadio.Enabled = True
						Me.countRadio.Enabled = True
						Me.minimumRadio.Enabled = True
						Me.maximumRadio.Enabled = True
						Me.sumRadio.Enabled = True
					Else
						Me.averageCheckBox.Enabled = True
						Me.countCheckBox.Enabled = True
						Me.minimumCheckBox.Enabled = True
						Me.maximumCheckBox.Enabled = True
						Me.sumCheckBox.Enabled = True
					End If
				ElseIf GetType( System.DateTime ) Is columnDataType Then
					If singleSummaryOnlyMode Then
						Me.countRadio.Enabled = True
						Me.minimumRadio.Enabled = True
						Me.maximumRadio.Enabled = True
					Else
						Me.countCheckBox.Enabled = True
						Me.minimumCheckBox.Enabled = True
						Me.maximumCheckBox.Enabled = True
					End If
				ElseIf GetType( System.IComparable ).IsAssignableFrom( columnDataType ) Then
					If singleSummaryOnlyMode Then
						Me.countRadio.Enabled = True
						Me.minimumRadio.Enabled = True
						Me.maximumRadio.Enabled = True
					Else
						Me.countCheckBox.Enabled = True
						Me.minimumCheckBox.Enabled = True
						Me.maximumCheckBox.Enabled = True
					End If
				Else
					If singleSummaryOnlyMode Then
						Me.countRadio.Enabled = True
					Else
						Me.countCheckBox.Enabled = True
					End If
				End If
			End If
		End If
	End Sub
End Class
