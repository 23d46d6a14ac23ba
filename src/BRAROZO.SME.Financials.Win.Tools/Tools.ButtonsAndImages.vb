' Builds the toolbar button sets for the financial screens and loads the icons they use. Each
' public Create function registers a fixed list of tools through AddButtonToSuperCollection, each
' with a key, a label, display style 4, a small icon from Images and a Category, then hands back
' the shared m_SuperCollection. Several lists leave out editing tools when the current company is
' in read-only mode. A few ToolClick handlers relay clicks to m_Events. Images decides once, from
' the screen colour depth, whether to slice bitmap strips or load one PNG resource per icon, and
' serves icons by ImageName value, with ImageCollection holding the PNG copies.
Imports Brarozo.SME
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes.UI.Win

Partial Public Class Tools

    ''' <summary>
    ''' Tags each registered tool. Generic is set to 1 and each later member counts up by one, so
    ''' Customers is 2, Bank is 8 and Print is 11; no member has the value 0.
    ''' </summary>
    Enum Category
        Generic = 1
        Customers
        Suppliers
        Stock
        Invoicing
        Nominal
        Reports
        Bank
        ''' <summary>
        ''' The brackets are needed because New is a Visual Basic keyword.
        ''' </summary>
        [New]
        Creditors
        Print
    End Enum

    'Toolbars specific to the bank
    Public Function CreateBankTransferButtons() As Microsoft.VisualBasic.Collection
        ' Every tool in this file passes display style 4 cast to ToolDisplayStyle and an icon from
        ' the one-argument Images.Image, which yields the 16 by 16 version; the two strings are a
        ' short label and a longer description.
        AddButtonToSuperCollection(btBankTransSaveAndClose, ToolbuttonKey.BankTransSaveAndClose, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save and Close", Category.Bank)
        AddButtonToSuperCollection(btBankTransSaveAndNew, ToolbuttonKey.BankTransSaveAndNew, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save and New", Category.Bank)
        AddButtonToSuperCollection(btBankTransCancel, ToolbuttonKey.BankTransCancel, "Cancel", CType(4, ToolDisplayStyle), Images.Image(ImageName.Close), "Cancel", Category.Bank)

        ' Returns m_SuperCollection as it stands after the calls above; when that field is Nothing
        ' the function runs on to End Function and, by Visual Basic rules, yields Nothing rather
        ' than an empty collection.
        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function
    ''' <summary>
    ''' Reconcile adds two tools the transfer list lacks, Print and Bank Adjustment, giving five
    ''' tools in all, each filed under Category.Bank.
    ''' </summary>
    Public Function CreateBankReconcileButtons() As Microsoft.VisualBasic.Collection

        AddButtonToSuperCollection(btReconcileSaveAndClose, ToolbuttonKey.ReconcileSaveAndClose, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save and Close", Category.Bank)
        AddButtonToSuperCollection(btReconcileSaveAndNew, ToolbuttonKey.ReconcileSaveAndNew, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save and New", Category.Bank)
        AddButtonToSuperCollection(btReconcileCancel, ToolbuttonKey.ReconcileCancel, "Cancel", CType(4, ToolDisplayStyle), Images.Image(ImageName.Close), "Cancel", Category.Bank)
        AddButtonToSuperCollection(btReconcilePrint, ToolbuttonKey.ReconcilePrint, "Print Bank Reconcile Report", CType(4, ToolDisplayStyle), Images.Image(ImageName.Print), "Print Bank Reconcile Report", Category.Bank)
        AddButtonToSuperCollection(btReconcileAdjustment, ToolbuttonKey.ReconcileAdjustment, "Bank Adjustment", CType(4, ToolDisplayStyle), Images.Image(ImageName.BankAdjustment), "Bank Adjustment", Category.Bank)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function
    Public Function CreateBankReceiptsAndPaymentsButtons(ByVal IsOpenedFor As Integer) As Microsoft.VisualBasic.Collection
        ' IsOpenedFor 0 selects receipt wording and any other value, for example 1, selects
        ' payment wording. Both branches register the same fields and keys, so only the
        ' descriptive text differs.
        If IsOpenedFor = 0 Then
            AddButtonToSuperCollection(btSaveAndNewReceipt, ToolbuttonKey.SaveAndNewReceipt, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save Receipt and Clears for new entry", Category.Bank)
            AddButtonToSuperCollection(btSaveAndCloseReceipt, ToolbuttonKey.SaveAndCloseReceipt, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save Receipt and Close Window", Category.Bank)
        Else
            AddButtonToSuperCollection(btSaveAndNewReceipt, ToolbuttonKey.SaveAndNewReceipt, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save Payment and Clears for new entry", Category.Bank)
            AddButtonToSuperCollection(btSaveAndCloseReceipt, ToolbuttonKey.SaveAndCloseReceipt, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save Payment and Close Window", Category.Bank)
        End If
        ' Clear is added after the save tools whatever IsOpenedFor holds.
        AddButtonToSuperCollection(btClearReceipt, ToolbuttonKey.ClearReceipt, "Clear Details", CType(4, ToolDisplayStyle), Images.Image(ImageName.Clear), "Clear current details", Category.Bank)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to any receipts and payments screens
    Public Function CreateReceiptsAndPaymentsButtons(ByVal IsOpenedFor As Integer) As Microsoft.VisualBasic.Collection

        ' In read-only mode the two allocation tools are skipped, but End Payslip, both save tools
        ' and Clear are still added, so that case yields four tools instead of six.
        If AppEngine.CurrentCompany.CurrentMode <> EditingMode.ReadOnly Then
            ' Both allocation tools and End Payslip share the Support icon, so only their labels
            ' tell them apart.
            AddButtonToSuperCollection(autoAllocateReceipt, ToolbuttonKey.AutoAllocateReceipt, "Auto Allocate", CType(4, ToolDisplayStyle), Images.Image(ImageName.Support), "Auto allocate current amount", Category.Bank)
            AddButtonToSuperCollection(withdrawUnallocatedReceipt, ToolbuttonKey.WithdrawUnallocatedReceipt, "Withdraw Unallocated", CType(4, ToolDisplayStyle), Images.Image(ImageName.Support), "Withdraw unallocated cash", Category.Bank)
        End If
        AddButtonToSuperCollection(endPayslipReceipt, ToolbuttonKey.EndPayslipReceipt, "End Payslip", CType(4, ToolDisplayStyle), Images.Image(ImageName.Support), "End current payslip", Category.Bank)

        ' Uses the same wording rule and the same fields and keys as
        ' CreateBankReceiptsAndPaymentsButtons, so the save and clear tools on both screens raise
        ' identical keys.
        If IsOpenedFor = 0 Then
            AddButtonToSuperCollection(btSaveAndNewReceipt, ToolbuttonKey.SaveAndNewReceipt, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save Receipt and Clears for new entry", Category.Bank)
            AddButtonToSuperCollection(btSaveAndCloseReceipt, ToolbuttonKey.SaveAndCloseReceipt, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save Receipt and Close Window", Category.Bank)
        Else
            AddButtonToSuperCollection(btSaveAndNewReceipt, ToolbuttonKey.SaveAndNewReceipt, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save Payment and Clears for new entry", Category.Bank)
            AddButtonToSuperCollection(btSaveAndCloseReceipt, ToolbuttonKey.SaveAndCloseReceipt, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save Payment and Close Window", Category.Bank)
        End If

        AddButtonToSuperCollection(btClearReceipt, ToolbuttonKey.ClearReceipt, "Clear Details", CType(4, ToolDisplayStyle), Images.Image(ImageName.Clear), "Clear current details", Category.Bank)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to the invoice page
    Public Function CreateInvoiceListButtons(ByVal invoiceList As Boolean) As Microsoft.VisualBasic.Collection
        ' Open and the print and export tools are always added; Cancel, whose description reads
        ' Delete Invoice, and Modify appear only outside read-only mode.
        AddButtonToSuperCollection(btOpenOnInvoiceList, ToolbuttonKey.OpenOnInvoiceList, "Open", CType(4, ToolDisplayStyle), Images.Image(ImageName.Open), "Open Invoice", Category.Invoicing)
        If AppEngine.CurrentCompany.CurrentMode <> EditingMode.ReadOnly Then
            AddButtonToSuperCollection(btCancelOnInvoiceList, ToolbuttonKey.CancelOnInvoiceList, "Cancel", CType(4, ToolDisplayStyle), Images.Image(ImageName.Close), "Delete Invoice", Category.Invoicing)
            AddButtonToSuperCollection(btModifyOnInvoiceList, ToolbuttonKey.ModifyOnInvoiceList, "Modify", CType(4, ToolDisplayStyle), Images.Image(ImageName.Support), "Modify Invoice", Category.Invoicing)
        End If
        AddButtonToSuperCollection(btViewInvoiceListReport, ToolbuttonKey.btViewInvoiceListReport, "Print Preview", CType(4, ToolDisplayStyle), Images.Image(ImageName.Print), "Preview Invoice List Report", Category.Invoicing)
        AddButtonToSuperCollection(btPrintInvoiceOnInvoiceList, ToolbuttonKey.PrintOnInvoiceList, "Print Invoice", CType(4, ToolDisplayStyle), Images.Image(ImageName.Print), "Print Selected Invoice", Category.Invoicing)
        AddButtonToSuperCollection(btPrintBatchOnInvoiceList, ToolbuttonKey.PrintBatchOnInvoiceList, "Print Batch", CType(4, ToolDisplayStyle), Images.Image(ImageName.Print), "Print Batch of Invoices", Category.Invoicing)
        AddButtonToSuperCollection(btExportToExcelOnInvoiceList, ToolbuttonKey.ExportToExcelOnInvoiceList, "Export", CType(4, ToolDisplayStyle), Images.Image(ImageName.Export), "Export Invoice List to Excel", Category.Invoicing)
        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to the manual or purchase invoices
    Public Function CreateManualOrPurchaseInvoiceButtons() As Microsoft.VisualBasic.Collection

        ' Calculate Net is registered first, ahead of the save and cancel tools, and uses the
        ' Support icon.
        AddButtonToSuperCollection(btCalculateInvoiceNet, ToolbuttonKey.CalculateInvoiceNet, "Calculate Net", CType(4, ToolDisplayStyle), Images.Image(ImageName.Support), "Calculate Invoice Net", Category.Invoicing)
        AddButtonToSuperCollection(btSaveAndCloseManualOrPurchaseInvoice, ToolbuttonKey.SaveAndCloseManualOrPurchaseInvoice, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save Invoice and Close", Category.Invoicing)
        AddButtonToSuperCollection(btSaveAndNewManualOrPurchaseInvoice, ToolbuttonKey.SaveAndNewManualOrPurchaseInvoice, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save Invoice and Clears for new invoice", Category.Invoicing)
        AddButtonToSuperCollection(btAbandonManualOrPurchaseInvoice, ToolbuttonKey.AbandonManualOrPurchaseInvoice, "Cancel", CType(4, ToolDisplayStyle), Images.Image(ImageName.Close), "Cancel Current Invoice", Category.Invoicing)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to the goods or service invoices
    Public Function CreateGoodsOrServiceInvoiceButtons() As Microsoft.VisualBasic.Collection

        ' The same three save and cancel tools as the manual or purchase list, but bound to
        ' separate fields and keys, and without Calculate Net.
        AddButtonToSuperCollection(btSaveAndCloseGoodsOrServiceInvoice, ToolbuttonKey.SaveAndCloseGoodsOrServiceInvoice, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save Invoice and Close", Category.Invoicing)
        AddButtonToSuperCollection(btSaveAndNewGoodsOrServiceInvoice, ToolbuttonKey.SaveAndNewGoodsOrServiceInvoice, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save Invoice and Clears for new invoice", Category.Invoicing)
        AddButtonToSuperCollection(btAbandonGoodsOrServiceInvoice, ToolbuttonKey.AbandonGoodsOrServiceInvoice, "Cancel", CType(4, ToolDisplayStyle), Images.Image(ImageName.Close), "Cancel Current Invoice", Category.Invoicing)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to the opening balances
    Public Function CreateOpeningBalanceButtons() As Microsoft.VisualBasic.Collection

        ' Opening balance tools are filed under Category.Invoicing.
        AddButtonToSuperCollection(btSaveAndCloseOpeningBalances, ToolbuttonKey.SaveAndCloseOpeningBalance, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save Opening Balances, and closes the form", Category.Invoicing)
        AddButtonToSuperCollection(btSaveAndNewOpeningBalances, ToolbuttonKey.SaveAndNewOpeningBalance, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save Opening Balances, and clears the form", Category.Invoicing)
        AddButtonToSuperCollection(btAbandonOpeningBalances, ToolbuttonKey.AbandonOpeningBalance, "Abandon", CType(4, ToolDisplayStyle), Images.Image(ImageName.Close), "Cancels the opening balance screen, does not save details", Category.Invoicing)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to the journal entry screen
    Public Function CreateJournalEntryButtons() As Microsoft.VisualBasic.Collection

        ' The field btSaveAndNewJournals is bound to key SaveJournal, the label Save and the plain
        ' Save icon; code that reacts to this tool must go by that key.
        AddButtonToSuperCollection(btSaveAndNewJournals, ToolbuttonKey.SaveJournal, "Save", CType(4, ToolDisplayStyle), Images.Image(ImageName.Save), "Save Journals", Category.Nominal)
        AddButtonToSuperCollection(btSaveAndCloseJournals, ToolbuttonKey.SaveAndCloseJournal, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save and Close Journal Entry", Category.Nominal)
        AddButtonToSuperCollection(btClearJournals, ToolbuttonKey.ClearJournal, "Clear Journals", CType(4, ToolDisplayStyle), Images.Image(ImageName.Clear), "Clear Journals", Category.Nominal)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to customer categories
    Public Function CreateCustomerCategoryButtons() As Microsoft.VisualBasic.Collection

        ' In read-only mode only the Cancel tool is added, so the screen offers no way to save
        ' category changes.
        If m_AppEngine.CurrentCompany.CurrentMode <> EditingMode.ReadOnly Then
            AddButtonToSuperCollection(btSaveCustomerCategories, ToolbuttonKey.SaveCustomerCategories, "Save Categories", CType(4, ToolDisplayStyle), Images.Image(ImageName.Save), "Save Categories", Category.Customers)
            AddButtonToSuperCollection(btSaveAndCloseCustomerCategories, ToolbuttonKey.SaveAndCloseCustomerCategories, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save and Close Categories", Category.Customers)
        End If
        AddButtonToSuperCollection(btAbandonCustomerCategoryChanges, ToolbuttonKey.AbandonCustomerCategoryChanges, "Cancel", CType(4, ToolDisplayStyle), Images.Image(ImageName.Close), "Cancel Category Changes", Category.Customers)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to supplier categories
    Public Function CreateSupplierCategoryButtons() As Microsoft.VisualBasic.Collection

        ' Applies the same read-only rule as the customer category list, with Category.Suppliers.
        If m_AppEngine.CurrentCompany.CurrentMode <> EditingMode.ReadOnly Then
            AddButtonToSuperCollection(btSaveSupplierCategories, ToolbuttonKey.SaveSupplierCategories, "Save Categories", CType(4, ToolDisplayStyle), Images.Image(ImageName.Save), "Save Categories", Category.Suppliers)
            AddButtonToSuperCollection(btSaveAndCloseSupplierCategories, ToolbuttonKey.SaveAndCloseSupplierCategories, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save and Close Categories", Category.Suppliers)
        End If
        AddButtonToSuperCollection(btAbandonSupplierCategoryChanges, ToolbuttonKey.AbandonSupplierCategoryChanges, "Cancel", CType(4, ToolDisplayStyle), Images.Image(ImageName.Close), "Cancel Category Changes", Category.Suppliers)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    'Toolbars specific to the additions and removal of an address
    Public Function CreateAddressButtons() As Microsoft.VisualBasic.Collection

        ' Address tools are filed under Category.Customers and use the CompanyDetails and Cut
        ' icons.
        AddButtonToSuperCollection(btNewAddress, ToolbuttonKey.NewAddress, "New Address", CType(4, ToolDisplayStyle), Images.Image(ImageName.CompanyDetails), "New Address", Category.Customers)
        AddButtonToSuperCollection(btDeleteAddress, ToolbuttonKey.DeleteAddress, "Delete Address", CType(4, ToolDisplayStyle), Images.Image(ImageName.Cut), "Delete Address", Category.Customers)

        If Not m_SuperCollection Is Nothing Then
            Return m_SuperCollection
        End If
    End Function

    ''' <summary>
    ''' Unlike the public builders this is private and returns nothing; it only registers the three
    ''' contact save tools under Category.Customers.
    ''' </summary>
    Private Sub CreateContactSaveButtons()
        AddButtonToSuperCollection(btSaveContact, ToolbuttonKey.ContactSave, "Save", CType(4, ToolDisplayStyle), Images.Image(ImageName.Save), "Save", Category.Customers)
        AddButtonToSuperCollection(btSaveCloseContact, ToolbuttonKey.ContactSaveAndClose, "Save and Close", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndClose), "Save and Close", Category.Customers)
        AddButtonToSuperCollection(btSaveNewContact, ToolbuttonKey.ContactSaveAndNew, "Save and New", CType(4, ToolDisplayStyle), Images.Image(ImageName.SaveAndNew), "Save and New", Category.Customers)
    End Sub

    ''' <summary>
    ''' The Handles clause ties this to the popup tool's ToolClick event; sender and e are not read,
    ''' and the click is relayed unchanged to m_Events.
    ''' </summary>
    Private Sub btNewGoodsInvoiceForNewBtnForPopup_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewGoodsInvoiceForNewBtnForPopup.ToolClick
        m_Events.FireCreateRemoteTradingInvoice()
    End Sub

    Private Sub btNewServiceInvoiceForNewBtnForPopup_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewServiceInvoiceForNewBtnForPopup.ToolClick
        m_Events.FireCreateRemoteServiceInvoice()
    End Sub

    Private Sub btNewPurchaseInvoiceForNewBtnForPopup_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewPurchaseInvoiceForNewBtnForPopup.ToolClick
        m_Events.FireCreateRemotePurchaseInvoice()
    End Sub

    Private Sub btNewManualInvoiceForNewBtnForPopup_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewManualInvoiceForNewBtnForPopup.ToolClick
        m_Events.FireCreateRemoteManualInvoice()
    End Sub

    Private Sub btNewJournalsForNewBtnForPopup_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btNewJournalsForNewBtnForPopup.ToolClick
        m_Events.FireCreateRemoteJournalEntry()
    End Sub

    ''' <summary>
    ''' Relays the company save click to m_Events, which raises the save event for whatever listens.
    ''' </summary>
    Private Sub btSaveCompany_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles btSaveCompany.ToolClick
        m_Events.FireSaveCompanyEvent()
    End Sub

End Class

''' <summary>
''' Holds every icon in shared state built once by the shared constructor, so all callers read the
''' same loaded images.
''' </summary>
Public NotInheritable Class Images
#Region " Order is important "

    ''' <summary>
    ''' Win32 imports used only by GetColorDepth; the device context and window handles are passed
    ''' as Integer.
    ''' </summary>
    Private Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function GetDC Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function ReleaseDC Lib "user32" (ByVal hWnd As Integer, ByVal hdc As Integer) As Integer
    ''' <summary>
    ''' GetDeviceCaps index values for the number of colour planes and for bits per pixel.
    ''' </summary>
    Private Const PLANES As Integer = 14
    Private Const BITSPIXEL As Integer = 12
    ''' <summary>
    ''' Shared field initializers run in declaration order before the body of Shared Sub New, so the
    ''' colour depth is fixed before GetImages reads it.
    ''' </summary>
    Private Shared mColorDepth As Integer = GetColorDepth()

#End Region

    ''' <summary>
    ''' Two stores per size: the ImageLists are filled on both loading paths, the ImageCollections
    ''' only on the PNG path.
    ''' </summary>
    Private Shared mSmallImages As ImageCollection = New ImageCollection
    Private Shared mSmallImageList As System.Windows.Forms.ImageList = New System.Windows.Forms.ImageList
    Private Shared mLargeImages As ImageCollection = New ImageCollection
    Private Shared mLargeImageList As System.Windows.Forms.ImageList = New System.Windows.Forms.ImageList

    ''' <summary>
    ''' Planes times bits per pixel, measured once when the type is initialised and never refreshed
    ''' afterwards.
    ''' </summary>
    Public Shared ReadOnly Property ColorDepth() As Integer
        Get
            Return mColorDepth
        End Get
    End Property

    ''' <summary>
    ''' ImageSize must be set before GetImages runs, because AddStrip cuts a strip into pieces of
    ''' that width; pixels of pure magenta are treated as transparent.
    ''' </summary>
    Shared Sub New()
        mSmallImageList.ImageSize = New Size(16, 16)
        mSmallImageList.TransparentColor = System.Drawing.Color.FromArgb(255, 0, 255)

        mLargeImageList.ImageSize = New Size(32, 32)
        mLargeImageList.TransparentColor = System.Drawing.Color.FromArgb(255, 0, 255)

        ' An exception during loading escapes the shared constructor, so the first use of Images
        ' then fails with a TypeInitializationException.
        GetImages()
    End Sub

    Private Shared Sub GetImages()
        ' Below 24 bits, for example a 16-bit display, one bitmap strip per size is used; at 24 or
        ' 32 bits each icon is loaded from its own PNG resource.
        If ColorDepth < 24 Then
            ' AddStrip slices by the list width, so a 16-pixel list given a strip 320 pixels wide
            ' gets 20 images; the strip's icon order must follow ImageName order for the index
            ' lookup to match.
            mSmallImageList.Images.AddStrip(System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("BRAROZO.SME.Financials.Win.Tools.SmallLowStrip.bmp")))
            mLargeImageList.Images.AddStrip(System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("BRAROZO.SME.Financials.Win.Tools.LargeLowStrip.bmp")))
        Else
            Dim imageName As String
            ' GetNames returns the names in order of their values. Image later uses the enum's
            ' integer value as the index into these collections, so the ImageName values must
            ' start at 0 with no gaps for the two to match. The resource is looked up by name
            ' plus "Large" or "Small", for example SaveAndClose becomes
            ' "BRAROZO.SME.Financials.Win.Tools.SaveAndCloseLarge.png".
            For Each imageName In [Enum].GetNames(GetType(ImageName))
                ' Each PNG resource is read twice per size, once for the ImageCollection and once
                ' for the ImageList, so the two stores hold separately loaded images at the same
                ' index.
                mLargeImages.Add(GetImage(imageName & "Large"))
                mLargeImageList.Images.Add(GetImage(imageName & "Large"))
                mSmallImages.Add(GetImage(imageName & "Small"))
                mSmallImageList.Images.Add(GetImage(imageName & "Small"))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds the resource name from the namespace prefix, the given name and ".png". When the
    ''' depth is below 24 the empty branch leaves the function to return Nothing, which GetImages
    ''' never meets because it calls this only on the PNG path.
    ''' </summary>
    Private Shared Function GetImage(ByVal imageName As String) As Image
        If ColorDepth < 24 Then
        Else
            Return System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("BRAROZO.SME.Financials.Win.Tools." & imageName.ToString & ".png"))
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing for any ImageSize value other than Small or Large.
    ''' </summary>
    Public Shared ReadOnly Property ImageList(ByVal imageSize As ImageSize) As ImageList
        Get
            Select Case imageSize
                Case BRAROZO.SME.Financials.Win.Tools.ImageSize.Small : Return mSmallImageList
                Case BRAROZO.SME.Financials.Win.Tools.ImageSize.Large : Return mLargeImageList
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The product logo: the large BRAROZOAccts image.
    ''' </summary>
    Public Shared ReadOnly Property GetBRAROZOLogo() As Image
        Get
            Return Image(ImageName.BRAROZOAccts, ImageSize.Large)
        End Get
    End Property

    Public Shared ReadOnly Property Image(ByVal imageName As ImageName) As Image
        Get
            ' The one-argument overload always gives the 16 by 16 image, which is the size every
            ' toolbar button above uses.
            Return Image(imageName, ImageSize.Small)
        End Get
    End Property

    ''' <summary>
    ''' Reads the store that matches the loading path, since below 24 bits the ImageCollections stay
    ''' empty. The ImageName value is the zero-based index, so a member with value 3 returns the
    ''' fourth image loaded; an ImageSize other than Small or Large returns Nothing.
    ''' </summary>
    Public Shared ReadOnly Property Image(ByVal imageName As ImageName, ByVal imageSize As ImageSize) As Image
        Get
            Select Case imageSize
                Case BRAROZO.SME.Financials.Win.Tools.ImageSize.Small
                    If ColorDepth < 24 Then
                        Return mSmallImageList.Images(imageName)
                    Else
                        Return mSmallImages(imageName)
                    End If
                Case BRAROZO.SME.Financials.Win.Tools.ImageSize.Large
                    If ColorDepth < 24 Then
                        Return mLargeImageList.Images(imageName)
                    Else
                        Return mLargeImages(imageName)
                    End If
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Multiplies planes by bits per pixel for the screen device context obtained with GetDC(0). A
    ''' typical display gives 1 times 32, which is 32 and selects the PNG path; if a call throws,
    ''' the fallback gives 1 times 8, which is 8 and selects the bitmap strips.
    ''' </summary>
    Private Shared Function GetColorDepth() As Integer

        Dim dc As Integer
        Dim nColorBits As Integer
        Dim nPlanes As Integer
        Try
            dc = GetDC(0)
            nPlanes = GetDeviceCaps(dc, PLANES)
            nColorBits = GetDeviceCaps(dc, BITSPIXEL)
            ReleaseDC(0, dc)
        Catch ex As Exception
            nPlanes = 1
            nColorBits = 8
        End Try
        Return nPlanes * nColorBits

    End Function

End Class

''' <summary>
''' Gives the CollectionBase storage typed Add, Remove and indexer members, so the PNG icons can be
''' stored and read by integer index.
''' </summary>
Public Class ImageCollection : Inherits CollectionBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Shadows hides every base member named Remove, so callers of this type reach only this
    ''' overload.
    ''' </summary>
    Public Shadows Sub Remove(ByVal image As Image)
        List.Remove(image)
    End Sub

    ''' <summary>
    ''' As the default property this lets callers write mLargeImages(index); an index outside the
    ''' stored range makes the underlying list throw ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As Image
        Get
            Return List(index)
        End Get
        Set(ByVal Value As Image)
            List(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the zero-based position of the new image, so the first image added sits at 0,
    ''' matching the first value of ImageName.
    ''' </summary>
    Public Function Add(ByVal image As Image) As Integer
        Return List.Add(image)
    End Function

End Class
