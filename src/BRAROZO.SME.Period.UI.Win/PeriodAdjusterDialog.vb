''' <summary>
''' Dialog that hosts a PeriodAdjuster2 and holds the period list it adjusts; OK writes the
''' adjusted dates back to the periods.
''' </summary>
Public Class PeriodAdjusterDialog
    Inherits System.Windows.Forms.Form

    Private mPeriods As cPeriodList
    Private mAdjuster As New PeriodAdjuster2
    Private WithEvents btnOK As New Button

    Public Sub New(ByVal periods As cPeriodList)
        Me.Text = "Period Adjuster"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        ' The client area is the adjuster's size plus 40 pixels of height for the OK button row.
        Me.ClientSize = New Size(mAdjuster.Width, mAdjuster.Height + 40)
        btnOK.Text = "OK"
        ' The button is placed 8 pixels in from the adjuster's right edge and 8 below it, using
        ' btnOK.Width as it stands before the button is added.
        btnOK.Location = New Point(mAdjuster.Width - btnOK.Width - 8, mAdjuster.Height + 8)
        Me.Controls.Add(mAdjuster)
        Me.Controls.Add(btnOK)
        ' Going through the property hands the same list to the adjuster.
        Me.Periods = periods
    End Sub

    Public Property Periods() As cPeriodList
        Get
            Return mPeriods
        End Get
        Set(ByVal Value As cPeriodList)
            mPeriods = Value
            mAdjuster.Periods = Value
        End Set
    End Property

    Public Property FirstStartDate() As Date
        Get
            Return mAdjuster.FirstStartDate
        End Get
        Set(ByVal Value As Date)
            mAdjuster.FirstStartDate = Value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With no period list nothing is saved, but the dialog still returns OK.
        If Not mPeriods Is Nothing Then mAdjuster.SavePeriods()
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
