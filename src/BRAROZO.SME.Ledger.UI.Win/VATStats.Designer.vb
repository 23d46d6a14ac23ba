Partial Class VATStats
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Box1 As System.Windows.Forms.Label
    Friend WithEvents Box2 As System.Windows.Forms.Label
    Friend WithEvents Box3 As System.Windows.Forms.Label
    Friend WithEvents Box4 As System.Windows.Forms.Label
    Friend WithEvents Box5 As System.Windows.Forms.Label
    Friend WithEvents Box6 As System.Windows.Forms.Label
    Friend WithEvents Box7 As System.Windows.Forms.Label
    Friend WithEvents Box8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Box9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents VATCodesLV As BRAROZO.SME.Codes.UI.Win.cVatCodeListView
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Box1 = New System.Windows.Forms.Label
        Me.Box2 = New System.Windows.Forms.Label
        Me.Box3 = New System.Windows.Forms.Label
        Me.Box4 = New System.Windows.Forms.Label
        Me.Box5 = New System.Windows.Forms.Label
        Me.Box6 = New System.Windows.Forms.Label
        Me.Box7 = New System.Windows.Forms.Label
        Me.Box8 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Box9 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.VATCodesLV = New BRAROZO.SME.Codes.UI.Win.cVatCodeListView
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Box1
        '
        Me.Box1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box1.Location = New System.Drawing.Point(584, 24)
        Me.Box1.Name = "Box1"
        Me.Box1.Size = New System.Drawing.Size(96, 32)
        Me.Box1.TabIndex = 0
        Me.Box1.Text = "xxx"
        Me.Box1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Box2
        '
        Me.Box2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box2.Location = New System.Drawing.Point(584, 72)
        Me.Box2.Name = "Box2"
        Me.Box2.Size = New System.Drawing.Size(96, 32)
        Me.Box2.TabIndex = 0
        Me.Box2.Text = "xxx"
        Me.Box2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Box3
        '
        Me.Box3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box3.Location = New System.Drawing.Point(584, 120)
        Me.Box3.Name = "Box3"
        Me.Box3.Size = New System.Drawing.Size(96, 32)
        Me.Box3.TabIndex = 0
        Me.Box3.Text = "xxx"
        Me.Box3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Box4
        '
        Me.Box4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box4.Location = New System.Drawing.Point(584, 168)
        Me.Box4.Name = "Box4"
        Me.Box4.Size = New System.Drawing.Size(96, 32)
        Me.Box4.TabIndex = 0
        Me.Box4.Text = "xxx"
        Me.Box4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Box5
        '
        Me.Box5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box5.Location = New System.Drawing.Point(584, 216)
        Me.Box5.Name = "Box5"
        Me.Box5.Size = New System.Drawing.Size(96, 32)
        Me.Box5.TabIndex = 0
        Me.Box5.Text = "xxx"
        Me.Box5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Box6
        '
        Me.Box6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box6.Location = New System.Drawing.Point(584, 264)
        Me.Box6.Name = "Box6"
        Me.Box6.Size = New System.Drawing.Size(96, 32)
        Me.Box6.TabIndex = 0
        Me.Box6.Text = "xxx"
        Me.Box6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Box7
        '
        Me.Box7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box7.Location = New System.Drawing.Point(584, 312)
        Me.Box7.Name = "Box7"
        Me.Box7.Size = New System.Drawing.Size(96, 32)
        Me.Box7.TabIndex = 0
        Me.Box7.Text = "xxx"
        Me.Box7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Box8
        '
        Me.Box8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box8.Location = New System.Drawing.Point(584, 360)
        Me.Box8.Name = "Box8"
        Me.Box8.Size = New System.Drawing.Size(96, 32)
        Me.Box8.TabIndex = 0
        Me.Box8.Text = "xxx"
        Me.Box8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(488, 32)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "VAT due on sales and other outputs"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(528, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Box 1"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(24, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(488, 32)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "VAT due on acquisitions from other EC Member States"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(528, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 32)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Box 2"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Location = New System.Drawing.Point(24, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(488, 32)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Total VAT due (the sum of boxes 1 and 2)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Location = New System.Drawing.Point(528, 120)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 32)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Box 3"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Location = New System.Drawing.Point(528, 168)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 32)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Box 4"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Location = New System.Drawing.Point(24, 168)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(488, 32)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "VAT reclaimed on purchases and other inputs (including acquisitions from the EC)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Location = New System.Drawing.Point(528, 216)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 32)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Box 5"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.Location = New System.Drawing.Point(24, 216)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(488, 32)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Net VAT to be paid to Customs or reclaimed by you (Difference between boxes 3 and " & _
            "4)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Box9
        '
        Me.Box9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Box9.Location = New System.Drawing.Point(584, 408)
        Me.Box9.Name = "Box9"
        Me.Box9.Size = New System.Drawing.Size(96, 32)
        Me.Box9.TabIndex = 0
        Me.Box9.Text = "xxx"
        Me.Box9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Location = New System.Drawing.Point(24, 264)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(488, 32)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Total value of sales and all other outputs excluding any VAT"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label12.Location = New System.Drawing.Point(24, 360)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(488, 32)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Total value of all supplies of goods and related services, excluding any VAT, to o" & _
            "ther EC Member States"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Location = New System.Drawing.Point(528, 264)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(40, 32)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Box 6"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label14.Location = New System.Drawing.Point(528, 360)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(40, 32)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Box 8"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label15.Location = New System.Drawing.Point(528, 312)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 32)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Box 7"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label16.Location = New System.Drawing.Point(528, 408)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 32)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "Box 9"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.VATCodesLV)
        Me.Panel1.Location = New System.Drawing.Point(16, 464)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(672, 168)
        Me.Panel1.TabIndex = 2
        '
        'VATCodesLV
        '
        Me.VATCodesLV.ConnectionBroker = ""
        Me.VATCodesLV.Location = New System.Drawing.Point(8, 8)
        Me.VATCodesLV.Name = "VATCodesLV"
        Me.VATCodesLV.Size = New System.Drawing.Size(648, 136)
        Me.VATCodesLV.TabIndex = 0
        Me.VATCodesLV.View = System.Windows.Forms.View.Details
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label17.Location = New System.Drawing.Point(24, 312)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(488, 32)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Total value of purchases and all other inputs excluding VAT"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label18.Location = New System.Drawing.Point(24, 408)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(488, 32)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "Total value of all acquisitions of goods and related services, excluding any VAT, " & _
            "from other EC Member States"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VATStats
        '
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Box1)
        Me.Controls.Add(Me.Box2)
        Me.Controls.Add(Me.Box3)
        Me.Controls.Add(Me.Box4)
        Me.Controls.Add(Me.Box5)
        Me.Controls.Add(Me.Box6)
        Me.Controls.Add(Me.Box7)
        Me.Controls.Add(Me.Box8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Box9)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "VATStats"
        Me.Size = New System.Drawing.Size(704, 672)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
