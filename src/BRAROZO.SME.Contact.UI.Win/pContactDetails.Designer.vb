Partial Class pContactDetails
    Inherits System.Windows.Forms.UserControl

    Public WithEvents lbCategory1 As System.Windows.Forms.Label
    Public WithEvents lbBalNow As System.Windows.Forms.Label
    Public WithEvents lbCreditLimit As System.Windows.Forms.Label
    Public WithEvents lbContCode As System.Windows.Forms.Label
    Public WithEvents lbVatNo As System.Windows.Forms.Label
    Public WithEvents tcContactInfo As System.Windows.Forms.TabControl
    Public WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtBalNow As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtCreditLimit As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NominalCodeWarning As System.Windows.Forms.PictureBox
    Friend WithEvents ReferenceCodeWarning As System.Windows.Forms.PictureBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ucmbPSDisc As BRAROZO.SME.Codes.UI.Win.PSDiscCombo
End Class
