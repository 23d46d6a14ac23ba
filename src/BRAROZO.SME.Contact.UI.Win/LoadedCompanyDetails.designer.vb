Imports System.Diagnostics.CodeAnalysis


Partial Class LoadedCompanyDetails
    Inherits System.Windows.Forms.UserControl

    'UserControl-Uberschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        ' Remove the handler that is watching for the company load event
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshCompanyOverviewEvent, AddressOf SelChanged

        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CompName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents PrimaryContact As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Telephone As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Fax As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Email As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Web As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtChart As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtNomFormat As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtVATScheme As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtInvoiceCountry As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtInvoicePostcode As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtInvoiceCounty As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtInvoiceTown As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtInvoiceAddress2 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtInvoiceAddress1 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtInvoiceAddress3 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtVatNumber As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtVatEcCode As Infragistics.Win.UltraWinEditors.UltraTextEditor

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.CompName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.PrimaryContact = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Telephone = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Fax = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Email = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Web = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtChart = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtNomFormat = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtVATScheme = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.txtInvoiceCountry = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtInvoicePostcode = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtInvoiceCounty = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtInvoiceTown = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtInvoiceAddress2 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtInvoiceAddress1 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtInvoiceAddress3 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtVatNumber = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtVatEcCode = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label18 = New System.Windows.Forms.Label
        CType(Me.CompName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrimaryContact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Telephone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Fax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Email, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Web, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtChart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNomFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVATScheme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvoiceCountry, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvoicePostcode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvoiceCounty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvoiceTown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvoiceAddress2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvoiceAddress1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvoiceAddress3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVatNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVatEcCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CompName
        '
        Appearance6.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance6.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance6.FontData.Bold = Infragistics.Win.DefaultableBoolean.[True]
        Appearance6.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.CompName.Appearance = Appearance6
        Me.CompName.Enabled = False
        Me.CompName.Location = New System.Drawing.Point(104, 8)
        Me.CompName.MaxLength = 50
        Me.CompName.Name = "CompName"
        Me.CompName.Size = New System.Drawing.Size(240, 21)
        Me.CompName.TabIndex = 4
        '
        'PrimaryContact
        '
        Appearance2.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance2.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.PrimaryContact.Appearance = Appearance2
        Me.PrimaryContact.Enabled = False
        Me.PrimaryContact.Location = New System.Drawing.Point(464, 8)
        Me.PrimaryContact.Name = "PrimaryContact"
        Me.PrimaryContact.Size = New System.Drawing.Size(240, 21)
        Me.PrimaryContact.TabIndex = 4
        '
        'Telephone
        '
        Appearance3.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance3.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance3.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.Telephone.Appearance = Appearance3
        Me.Telephone.Enabled = False
        Me.Telephone.Location = New System.Drawing.Point(104, 32)
        Me.Telephone.Name = "Telephone"
        Me.Telephone.Size = New System.Drawing.Size(95, 21)
        Me.Telephone.TabIndex = 4
        '
        'Fax
        '
        Appearance4.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance4.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.Fax.Appearance = Appearance4
        Me.Fax.Enabled = False
        Me.Fax.Location = New System.Drawing.Point(248, 32)
        Me.Fax.Name = "Fax"
        Me.Fax.Size = New System.Drawing.Size(95, 21)
        Me.Fax.TabIndex = 4
        '
        'Email
        '
        Appearance5.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance5.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance5.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.Email.Appearance = Appearance5
        Me.Email.Enabled = False
        Me.Email.Location = New System.Drawing.Point(104, 56)
        Me.Email.Name = "Email"
        Me.Email.Size = New System.Drawing.Size(240, 21)
        Me.Email.TabIndex = 4
        '
        'Web
        '
        Appearance8.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance8.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance8.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.Web.Appearance = Appearance8
        Me.Web.Enabled = False
        Me.Web.Location = New System.Drawing.Point(464, 32)
        Me.Web.Name = "Web"
        Me.Web.Size = New System.Drawing.Size(240, 21)
        Me.Web.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 21)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(368, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 21)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Contact:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 21)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Telephone:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(200, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 21)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Fax:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 21)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Email"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(368, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 21)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Website"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 21)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Chart"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtChart
        '
        Appearance7.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance7.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance7.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtChart.Appearance = Appearance7
        Me.txtChart.Enabled = False
        Me.txtChart.Location = New System.Drawing.Point(104, 80)
        Me.txtChart.Name = "txtChart"
        Me.txtChart.Size = New System.Drawing.Size(240, 21)
        Me.txtChart.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(368, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 21)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Nominal Format"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNomFormat
        '
        Appearance1.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance1.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance1.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtNomFormat.Appearance = Appearance1
        Me.txtNomFormat.Enabled = False
        Me.txtNomFormat.Location = New System.Drawing.Point(464, 56)
        Me.txtNomFormat.Name = "txtNomFormat"
        Me.txtNomFormat.Size = New System.Drawing.Size(240, 21)
        Me.txtNomFormat.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(368, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 21)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "VAT Scheme"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVATScheme
        '
        Appearance19.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance19.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance19.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtVATScheme.Appearance = Appearance19
        Me.txtVATScheme.Enabled = False
        Me.txtVATScheme.Location = New System.Drawing.Point(464, 80)
        Me.txtVATScheme.Name = "txtVATScheme"
        Me.txtVATScheme.Size = New System.Drawing.Size(240, 21)
        Me.txtVATScheme.TabIndex = 4
        '
        'txtInvoiceCountry
        '
        Appearance17.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance17.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance17.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtInvoiceCountry.Appearance = Appearance17
        Me.txtInvoiceCountry.Enabled = False
        Me.txtInvoiceCountry.Location = New System.Drawing.Point(249, 256)
        Me.txtInvoiceCountry.Name = "txtInvoiceCountry"
        Me.txtInvoiceCountry.Size = New System.Drawing.Size(95, 21)
        Me.txtInvoiceCountry.TabIndex = 33
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(205, 256)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 21)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "Country:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtInvoicePostcode
        '
        Appearance10.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance10.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance10.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtInvoicePostcode.Appearance = Appearance10
        Me.txtInvoicePostcode.Enabled = False
        Me.txtInvoicePostcode.Location = New System.Drawing.Point(104, 256)
        Me.txtInvoicePostcode.Name = "txtInvoicePostcode"
        Me.txtInvoicePostcode.Size = New System.Drawing.Size(95, 21)
        Me.txtInvoicePostcode.TabIndex = 31
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 256)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 21)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "Postcode:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtInvoiceCounty
        '
        Appearance11.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance11.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance11.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtInvoiceCounty.Appearance = Appearance11
        Me.txtInvoiceCounty.Enabled = False
        Me.txtInvoiceCounty.Location = New System.Drawing.Point(104, 232)
        Me.txtInvoiceCounty.Name = "txtInvoiceCounty"
        Me.txtInvoiceCounty.Size = New System.Drawing.Size(240, 21)
        Me.txtInvoiceCounty.TabIndex = 29
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 232)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(96, 21)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "County:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtInvoiceTown
        '
        Appearance13.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance13.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance13.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtInvoiceTown.Appearance = Appearance13
        Me.txtInvoiceTown.Enabled = False
        Me.txtInvoiceTown.Location = New System.Drawing.Point(104, 208)
        Me.txtInvoiceTown.Name = "txtInvoiceTown"
        Me.txtInvoiceTown.Size = New System.Drawing.Size(240, 21)
        Me.txtInvoiceTown.TabIndex = 27
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 208)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 21)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Town:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtInvoiceAddress2
        '
        Appearance12.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance12.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance12.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtInvoiceAddress2.Appearance = Appearance12
        Me.txtInvoiceAddress2.Enabled = False
        Me.txtInvoiceAddress2.Location = New System.Drawing.Point(104, 160)
        Me.txtInvoiceAddress2.Name = "txtInvoiceAddress2"
        Me.txtInvoiceAddress2.Size = New System.Drawing.Size(240, 21)
        Me.txtInvoiceAddress2.TabIndex = 24
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 160)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 21)
        Me.Label15.TabIndex = 23
        Me.Label15.Text = "Address 2:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtInvoiceAddress1
        '
        Appearance14.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance14.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance14.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtInvoiceAddress1.Appearance = Appearance14
        Me.txtInvoiceAddress1.Enabled = False
        Me.txtInvoiceAddress1.Location = New System.Drawing.Point(104, 136)
        Me.txtInvoiceAddress1.MaxLength = 50
        Me.txtInvoiceAddress1.Name = "txtInvoiceAddress1"
        Me.txtInvoiceAddress1.Size = New System.Drawing.Size(240, 21)
        Me.txtInvoiceAddress1.TabIndex = 22
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 136)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 21)
        Me.Label16.TabIndex = 21
        Me.Label16.Text = "Address 1:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtInvoiceAddress3
        '
        Appearance9.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance9.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance9.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtInvoiceAddress3.Appearance = Appearance9
        Me.txtInvoiceAddress3.Enabled = False
        Me.txtInvoiceAddress3.Location = New System.Drawing.Point(104, 184)
        Me.txtInvoiceAddress3.Name = "txtInvoiceAddress3"
        Me.txtInvoiceAddress3.Size = New System.Drawing.Size(240, 21)
        Me.txtInvoiceAddress3.TabIndex = 25
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 184)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 21)
        Me.Label17.TabIndex = 26
        Me.Label17.Text = "Address 3:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVatNumber
        '
        Appearance18.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance18.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance18.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtVatNumber.Appearance = Appearance18
        Me.txtVatNumber.Enabled = False
        Me.txtVatNumber.Location = New System.Drawing.Point(464, 104)
        Me.txtVatNumber.MaxLength = 50
        Me.txtVatNumber.Name = "txtVatNumber"
        Me.txtVatNumber.Size = New System.Drawing.Size(240, 21)
        Me.txtVatNumber.TabIndex = 37
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(368, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 21)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "VAT No.:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVatEcCode
        '
        Appearance21.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance21.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance21.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.txtVatEcCode.Appearance = Appearance21
        Me.txtVatEcCode.Enabled = False
        Me.txtVatEcCode.Location = New System.Drawing.Point(104, 104)
        Me.txtVatEcCode.MaxLength = 50
        Me.txtVatEcCode.Name = "txtVatEcCode"
        Me.txtVatEcCode.Size = New System.Drawing.Size(240, 21)
        Me.txtVatEcCode.TabIndex = 36
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 104)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(96, 21)
        Me.Label18.TabIndex = 38
        Me.Label18.Text = "VAT EC Code:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LoadedCompanyDetails
        '
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtVatEcCode)
        Me.Controls.Add(Me.txtVatNumber)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtInvoiceCountry)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtInvoicePostcode)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtInvoiceCounty)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtInvoiceTown)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtInvoiceAddress2)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.txtInvoiceAddress1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtInvoiceAddress3)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CompName)
        Me.Controls.Add(Me.PrimaryContact)
        Me.Controls.Add(Me.Telephone)
        Me.Controls.Add(Me.Fax)
        Me.Controls.Add(Me.Email)
        Me.Controls.Add(Me.Web)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtChart)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtNomFormat)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtVATScheme)
        Me.Name = "LoadedCompanyDetails"
        Me.Size = New System.Drawing.Size(712, 288)
        CType(Me.CompName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrimaryContact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Telephone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Fax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Email, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Web, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtChart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNomFormat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVATScheme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvoiceCountry, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvoicePostcode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvoiceCounty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvoiceTown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvoiceAddress2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvoiceAddress1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvoiceAddress3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVatNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVatEcCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
